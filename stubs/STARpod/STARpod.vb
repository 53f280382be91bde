' Stand-in for the STARpod, the USB adapter that bridges a serial port to the modules' I2C bus.
' It opens a pseudo-terminal, prints its SERIAL_PORTS entry, then answers each frame written to it
' with the reply the program waits for, printing one line a frame to standard error. A0h always
' answers; A2h only while the switches are at SFP. Register &H7F of A0h selects the page that
' its registers 128-255 come from. A device that doesn't answer reads &HFF.
Module STARpod
    Declare Function posix_openpt Lib "libc" (Flags As Integer) As Integer
    Declare Function grantpt Lib "libc" (Fd As Integer) As Integer
    Declare Function unlockpt Lib "libc" (Fd As Integer) As Integer
    Declare Function ptsname Lib "libc" (Fd As Integer) As IntPtr
    Declare Function open Lib "libc" (Path As String, Flags As Integer) As Integer
    Declare Function read Lib "libc" (Fd As Integer, Buffer As Byte(), Count As IntPtr) As IntPtr
    Declare Function write Lib "libc" (Fd As Integer, Buffer As Byte(), Count As IntPtr) As IntPtr

    Const O_RDWR_NOCTTY = &H102
    ' Rows 0-255 are A0h's pages (its registers 0-127 always come from row 0), row 256 is A2h.
    Dim Memory(256, 255) As Byte
    Dim Switches As Byte = 0

    Function Row(Address As Integer, Register As Integer) As Integer
        If Address = &HA2 Then Return 256
        Return If(Register < 128, 0, Memory(0, &H7F))
    End Function

    Sub Main()
        Dim Master = posix_openpt(O_RDWR_NOCTTY)
        grantpt(Master)
        unlockpt(Master)
        Dim SlavePath = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(Master))
        ' Kept open here so that the program may close and reopen the port.
        open(SlavePath, O_RDWR_NOCTTY)
        Console.WriteLine("USB\VID_04D8&PID_FFEE\{0}={1}", Process.GetCurrentProcess().Id, SlavePath)

        Dim Frame(63) As Byte
        Do
            Dim Length = read(Master, Frame, New IntPtr(Frame.Length)).ToInt32()
            If Length < 1 Then Exit Do
            Dim Reply As Byte() = {}
            Select Case Frame(0)
                Case &H5A ' mode set, or version
                    Reply = If(Frame(1) = 2, New Byte() {&HFF, 0}, New Byte() {1, 0, 0})
                Case &H63 ' all switches to SFP (0) or QSFP (3)
                    Switches = Frame(1)
                    Reply = {1}
                Case &H55 ' address, register, count, data to write
                    Dim Address = Frame(1) And &HFE
                    Dim Answers = Address = &HA0 OrElse (Address = &HA2 AndAlso Switches = 0)
                    If Frame(1) <> Address Then
                        ReDim Reply(Frame(3) - 1)
                        For N = 0 To Frame(3) - 1
                            Dim Register = (Frame(2) + N) And &HFF
                            Reply(N) = If(Answers, Memory(Row(Address, Register), Register), &HFF)
                        Next
                    Else
                        If Answers Then Memory(Row(Address, Frame(2)), Frame(2)) = Frame(4)
                        Reply = {If(Answers, 1, 0)}
                    End If
            End Select
            write(Master, Reply, New IntPtr(Reply.Length))
            Console.Error.WriteLine("{0} -> {1}", BitConverter.ToString(Frame, 0, Length), BitConverter.ToString(Reply))
        Loop
    End Sub
End Module
