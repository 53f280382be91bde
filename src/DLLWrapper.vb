''' <summary>
''' Shared entry point that keeps one OpticsDevice for the whole program and passes each call
''' straight to it. Wrapper_InitOpticsLibrary must run first, because it creates that object, finds
''' the STARpod's serial port through a WMI query and opens it; the other wrappers depend on it.
''' </summary>
Public Class DLLWrapper
    Public Shared OpticsDeviceObject As OpticsDevice

    Public Shared Sub Wrapper_InitOpticsLibrary()
        OpticsDeviceObject = New OpticsDevice()

        Dim objWMIService, objItem, colItems
        Dim StarPodComPort
        StarPodComPort = Nothing
        objWMIService = GetObject("winmgmts:\\.\root\cimv2")
        colItems = objWMIService.ExecQuery("Select * from Win32_SerialPort")

        For Each objItem In colItems
            ' InStr returns a nonzero position when the ID string is found, and Exit For keeps the
            ' first matching port.
            If InStr(objItem.PNPDeviceID, "VID_04D8&PID_FFEE") Then
                StarPodComPort = objItem.DeviceID
                Exit For
            End If
        Next

        ' Application.Exit does not stop this method, so Return is needed to keep InitDevice from
        ' getting a Nothing port name.
        If StarPodComPort = Nothing Then
            MsgBox("Detection of STARpod failed.  Please ensure that it is plugged into an available USB port and powered on.", MsgBoxStyle.Critical)
            Application.Exit()
            Return
        End If
        ' InitDevice returns 1 only when opening the port throws.
        If OpticsDeviceObject.InitDevice(StarPodComPort) = 1 Then
            MsgBox("Opening the STARpod's port " & StarPodComPort & " failed.  Please ensure that no other program is using it.", MsgBoxStyle.Critical)
            Application.Exit()
        End If
    End Sub

    Public Shared Sub Wrapper_SetAllSwitchesToSFP()
        OpticsDeviceObject.SetAllSwitchesToSFP()
    End Sub

    Public Shared Sub Wrapper_SetAllSwitchesToQSFP()
        OpticsDeviceObject.SetAllSwitchesToQSFP()
    End Sub

    Public Shared Sub Wrapper_SetQSFPPageNumber(ByVal QSFPPageNum As Byte)
        OpticsDeviceObject.SetQSFPPageNumber(QSFPPageNum)
    End Sub

    Public Shared Function Wrapper_AccessDevice(ByVal DevID As Byte, ByVal ReadWrite As Byte, ByVal SFPDevAddress As Byte, ByVal XFPPageNum As Byte, ByVal IntAdd As Byte, ByVal DataToWrite As Byte, BytesToRead As Byte) As Byte()
        Return OpticsDeviceObject.AccessDevice(DevID, ReadWrite, SFPDevAddress, XFPPageNum, IntAdd, DataToWrite, BytesToRead)
    End Function
End Class
