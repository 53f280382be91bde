Public Class OpticsDevice

    '**************************************************************************************
    '*  Public Interface to retrieve and set QSFP registers and other devices
    '**************************************************************************************

    Dim USB_I2C As New IO.Ports.SerialPort()
    Dim Waited As New Stopwatch()


    ''' <summary>
    ''' DevID 0 is the SFP module and 1 the adapter. ReadWrite 0 reads and 1 writes. Index 256 of
    ''' the result is a status byte and indexes 0-255 hold register values. A valid DevID with any
    ''' other ReadWrite returns the prefill, status &amp;HA5.
    ''' </summary>
    Public Function AccessDevice(ByVal DevID As Byte, ByVal ReadWrite As Byte, ByVal SFPDevAddress As Byte, ByVal XFPPageNum As Byte, ByVal IntAdd As Byte, ByVal DataToWrite As Byte, BytesToRead As Byte) As Byte()

        Dim ReceLine(256) As Byte
        Dim buf(400) As Byte
        Dim I As Byte = 0
        Dim x As Integer = 0


        '*** Falling into one of the four following cases... as there are only four options here ***
        '  1. STARpod or QSFP page 0*, Read
        '  2. SFP, Read
        '  3. STARpod or QSFP page 0*, Write
        '  4. SFP, Write
        '* XFP is handled as QSFP page 0 here

        '*** Preset "returned string" buffer characters to 165, jic **
        If (DevID > 1) Then
            ' This return comes before the prefill, so the caller gets all zeros, not &HA5.
            MessageBox.Show("Invalid use of function...")
            Return ReceLine
        End If

        ' Slots the request does not cover keep &HA5.
        While (x < 257)
            ReceLine(x) = &HA5
            x = x + 1
        End While

        '******* Read STARpod Registers ********
        If (DevID = 1) And (ReadWrite = 0) Then

            ' Zero means dump all 256 registers from address 0. IntAdd is ignored then, so a
            ' zero-length read cannot be asked for.
            If (BytesToRead = 0) Then

                While I < 255
                    buf(0) = &H55 'this is STARpod-specific and not a valid I2C operation for the next devices' bus
                    buf(1) = &HA1
                    buf(2) = I
                    buf(3) = 1      'read a single byte at a time

                    ' Frame: &H55, device address, register, count 1. Reads use the odd address
                    ' and writes the even one, following the I2C read/write bit.
                    USB_I2C.Write(buf, 0, 4)

                    ' Waits for the reply byte so the Read below takes it at once; with no reply
                    ' within ReadTimeout, the Read times out.
                    Waited.Restart()
                    Do
                    Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

                    USB_I2C.Read(buf, 0, 1)

                    ReceLine(I) = buf(0)

                    I = I + 1

                    Threading.Thread.Sleep(6)

                End While


                buf(0) = &H55
                buf(1) = &HA1
                buf(2) = &HFF
                buf(3) = 1      'read a single byte at a time


                USB_I2C.Write(buf, 0, 4)

                Waited.Restart()
                Do
                Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

                USB_I2C.Read(buf, 0, 1)

                Threading.Thread.Sleep(6)
                ReceLine(255) = buf(0)

            Else
                While (I < BytesToRead)
                    buf(0) = &H55 'this is STARpod-specific and not a valid I2C operation for the next devices' bus
                    buf(1) = &HA1
                    buf(2) = IntAdd
                    buf(3) = 1      'read a single byte at a time


                    USB_I2C.Write(buf, 0, 4)

                    Waited.Restart()
                    Do
                    Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

                    USB_I2C.Read(buf, 0, 1)

                    ' Stored by register address, not by position: IntAdd 10 with BytesToRead 3
                    ' fills indexes 10 to 12. IntAdd + BytesToRead must stay at most 256 or the Byte
                    ' overflows.
                    ReceLine(IntAdd) = buf(0)

                    I = I + 1
                    If I < BytesToRead Then IntAdd = IntAdd + 1

                    Threading.Thread.Sleep(6)
                End While

            End If

            ReceLine(256) = 1
            '******* Read SFP Registers ********
        ElseIf (DevID = 0) And (ReadWrite = 0) Then

            If (BytesToRead = 0) Then

                While I < 255
                    buf(0) = &H55
                    ' SFPDevAddress 0 reads the &HA0/&HA1 device, and any other value reads the
                    ' &HA2/&HA3 one.
                    If (SFPDevAddress = 0) Then
                        buf(1) = &HA1
                    Else
                        buf(1) = &HA3
                    End If
                    buf(2) = I
                    buf(3) = 1      '1 byte read

                    USB_I2C.Write(buf, 0, 4)

                    Waited.Restart()
                    Do
                    Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

                    USB_I2C.Read(buf, 0, 1)

                    ReceLine(I) = buf(0)

                    I = I + 1

                    ' SFP reads wait 15 ms per byte against 6 ms for the adapter, so a full dump
                    ' takes at least 256 × 15 ms ≈ 3.8 s.
                    Threading.Thread.Sleep(15)


                End While


                buf(0) = &H55
                If (SFPDevAddress = 0) Then
                    buf(1) = &HA1
                Else
                    buf(1) = &HA3
                End If
                buf(2) = &HFF
                buf(3) = 1      '1 byte read

                USB_I2C.Write(buf, 0, 4)
                Waited.Restart()
                Do
                Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout
                USB_I2C.Read(buf, 0, 1)

                Threading.Thread.Sleep(15)

                ReceLine(255) = buf(0)
            Else
                While (I < BytesToRead)
                    buf(0) = &H55
                    If (SFPDevAddress = 0) Then
                        buf(1) = &HA1
                    Else
                        buf(1) = &HA3
                    End If
                    buf(2) = IntAdd
                    buf(3) = 1      '1 byte read

                    USB_I2C.Write(buf, 0, 4)

                    Waited.Restart()
                    Do
                    Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

                    USB_I2C.Read(buf, 0, 1)

                    ReceLine(IntAdd) = buf(0)

                    I = I + 1
                    If I < BytesToRead Then IntAdd = IntAdd + 1

                    Threading.Thread.Sleep(15)
                End While

            End If

            ReceLine(256) = 1


            '******* Write STARpod Registers ********
        ElseIf (DevID = 1) And (ReadWrite = 1) Then
            buf(0) = &H55           'starpod-specific code to send dB directly to starpod #
            buf(1) = &HA0
            buf(2) = IntAdd         'user entry from function call (always register 0 for coupling coefficient sel)
            buf(3) = 1              'one byte at a time
            buf(4) = DataToWrite    'user entry from function call (stands in for "x" 1 - 15 set coupling coeff
            USB_I2C.Write(buf, 0, 5)
            Waited.Restart()
            Do
            Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout
            USB_I2C.Read(buf, 0, 1)
            ' A reply of 0 becomes status &HF0, and any other reply becomes 1.
            If buf(0) = 0 Then
                ReceLine(256) = &HF0
            Else
                ReceLine(256) = 1
            End If
            Threading.Thread.Sleep(170)
            '******* Write SFP Registers ********
        ElseIf (DevID = 0) And (ReadWrite = 1) Then
            ' With 150 ms before and 170 ms after, consecutive SFP writes are at least 320 ms
            ' apart.
            Threading.Thread.Sleep(150)
            buf(0) = &H55
            If (SFPDevAddress = 0) Then
                buf(1) = &HA0
            Else
                buf(1) = &HA2
            End If
            buf(2) = IntAdd
            buf(3) = 1              'one byte at a time
            buf(4) = DataToWrite
            USB_I2C.Write(buf, 0, 5)
            Waited.Restart()
            Do
            Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout
            USB_I2C.Read(buf, 0, 1)
            If buf(0) = 0 Then
                ReceLine(256) = &HF0
            Else
                ReceLine(256) = 1
            End If
            Threading.Thread.Sleep(170)
        End If


        Return ReceLine

    End Function


    ''' <summary>
    ''' Returns 1 if the port cannot be opened, else 0. An open port is closed first so the same
    ''' port name can be reopened.
    ''' </summary>
    Public Function InitDevice(ByVal ComPortNum As String) As Byte
        '*** Terminates Open port connection ***
        If (USB_I2C.IsOpen = True) Then
            USB_I2C.Close()
        End If

        '*** Setup comport to connect to ***
        Try
            ' 19200 baud, 8 data bits, no parity, two stop bits.
            USB_I2C = My.Computer.Ports.OpenSerialPort(ComPortNum, 19200, IO.Ports.Parity.None, 8, IO.Ports.StopBits.Two)
        Catch
            Return 1
        End Try


        ' This timeout applies to Read calls and to the loop before each Read that waits for the
        ' reply bytes.
        USB_I2C.ReadTimeout = 500

        '*** Initiate communications properly ***
        Dim buffer(10) As Byte
        '*** Stop Operation ***
        buffer(0) = &H5A
        buffer(1) = &H2
        buffer(2) = &H60

        ' Each init command's whole reply (2, 2, then 3 bytes) is read, so none is left to satisfy
        ' a later BytesToRead check.
        USB_I2C.Write(buffer, 0, 3)

        Waited.Restart()
        Do
        Loop Until USB_I2C.BytesToRead >= 2 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

        USB_I2C.Read(buffer, 0, 2)

        buffer(0) = &H5A
        buffer(1) = &H2
        buffer(2) = &H10
        buffer(3) = &HB0

        USB_I2C.Write(buffer, 0, 4)
        Waited.Restart()
        Do
        Loop Until USB_I2C.BytesToRead >= 2 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

        USB_I2C.Read(buffer, 0, 2)

        buffer(0) = &H5A
        buffer(1) = &H1
        buffer(2) = &H0
        buffer(3) = &H0

        USB_I2C.Write(buffer, 0, 4)

        Waited.Restart()
        Do
        Loop Until USB_I2C.BytesToRead >= 3 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout

        USB_I2C.Read(buffer, 0, 3)
        Threading.Thread.Sleep(1000)

        Return 0
    End Function


    ''' <summary>
    ''' &amp;H63 with 0 sets every channel switch to SFP. SetAllSwitchesToQSFP sends 3.
    ''' </summary>
    Public Sub SetAllSwitchesToSFP()
        Dim buffer(400) As Byte

        buffer(0) = &H63
        buffer(1) = &H0
        USB_I2C.Write(buffer, 0, 2)
        Waited.Restart()
        Do
        Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout
        ' The ack is read though unused, so it cannot be taken as the reply to the next command.
        USB_I2C.Read(buffer, 0, 1)

        Threading.Thread.Sleep(6)

    End Sub

    Public Sub SetAllSwitchesToQSFP()
        Dim buffer(400) As Byte

        buffer(0) = &H63
        buffer(1) = &H3
        USB_I2C.Write(buffer, 0, 2)
        Waited.Restart()
        Do
        Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout
        USB_I2C.Read(buffer, 0, 1)

        Threading.Thread.Sleep(6)

    End Sub


    ''' <summary>
    ''' Writes the page number to register &amp;H7F, the QSFP page-select byte, through the same
    ''' write frame AccessDevice uses. Later reads of registers 128-255 come from that page.
    ''' </summary>
    Public Sub SetQSFPPageNumber(ByVal QSFPPageNum As Byte)
        Dim buffer(400) As Byte

        buffer(0) = &H55
        buffer(1) = &HA0
        buffer(2) = &H7F
        buffer(3) = 1
        buffer(4) = QSFPPageNum
        USB_I2C.Write(buffer, 0, 5)
        Waited.Restart()
        Do
        Loop Until USB_I2C.BytesToRead >= 1 OrElse Waited.ElapsedMilliseconds >= USB_I2C.ReadTimeout
        USB_I2C.Read(buffer, 0, 1)
        Threading.Thread.Sleep(50)
    End Sub


End Class
