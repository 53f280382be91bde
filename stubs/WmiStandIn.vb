' Stand-in for Windows Management Instrumentation, which Mono lacks (there is no COM): compiled
' into SFPTuning off Windows, where it is found before Microsoft.VisualBasic's GetObject.
' ExecQuery returns the serial ports that the setting SERIAL_PORTS names, as
' PNPDeviceID=DeviceID entries separated by ";".
Public Module WmiStandIn
    Public Function GetObject(PathName As String) As Object
        Return New WmiService()
    End Function

    Public Class WmiService
        Public Function ExecQuery(Query As String) As Object
            Return From Entry In Split(Environ("SERIAL_PORTS"), ";") Where Entry <> ""
                   Let Parts = Entry.Split("="c)
                   Select New With {.PNPDeviceID = Parts(0), .DeviceID = Parts(1)}
        End Function
    End Class
End Module
