''' <summary>
''' Gives manual access to optics modules through DLLWrapper: loading the form initializes the
''' library, and each button makes one library call. Read and Write share one handler. That handler
''' prints the array Wrapper_AccessDevice returns, which holds each register's value at its own
''' address and the status at index 256.
''' </summary>
Public Class SFPTuningForm

    Private Sub SFPTuningForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DLLWrapper.Wrapper_InitOpticsLibrary()
    End Sub

    ' The device choice runs SFP A0h, SFP A2h, STARpod: DevID is its index \ 2 and
    ' SFPDevAddress its index Mod 2.
    Private Sub ReadWriteButton_Click(sender As Object, e As EventArgs) Handles ReadButton.Click, WriteButton.Click
        ' WriteButton sends 1 and any other sender, here ReadButton, sends 0.
        Dim ReadWrite As Byte = If(sender Is WriteButton, 1, 0)
        Dim ReceLine = DLLWrapper.Wrapper_AccessDevice(DeviceComboBox.SelectedIndex \ 2, ReadWrite, DeviceComboBox.SelectedIndex Mod 2, 0, RegisterUpDown.Value, ValueUpDown.Value, CountUpDown.Value)
        Dim Output = ""

        If ReadWrite = 0 Then
            ' Count 0 reads all 256 registers from address 0.
            Dim First As Integer = RegisterUpDown.Value, Count As Integer = CountUpDown.Value
            If Count = 0 Then First = 0 : Count = 256
            For Address = First To First + Count - 1
                ' Values are taken at their own addresses, so reading 2 from &H40 prints entries
                ' 40 and 41.
                Output &= String.Format("{0:X2}: {1:X2}", Address, ReceLine(Address)) & vbCrLf
            Next
        End If
        ' A write prints only the status, such as 01 when the device answers or F0 when the SFP
        ' A2h device is chosen while the switches are at QSFP.
        OutputTextBox.Text = Output & String.Format("Status: {0:X2}", ReceLine(256))
    End Sub

    Private Sub SFPButton_Click(sender As Object, e As EventArgs) Handles SFPButton.Click
        DLLWrapper.Wrapper_SetAllSwitchesToSFP()
    End Sub

    Private Sub QSFPButton_Click(sender As Object, e As EventArgs) Handles QSFPButton.Click
        DLLWrapper.Wrapper_SetAllSwitchesToQSFP()
    End Sub

    Private Sub PageButton_Click(sender As Object, e As EventArgs) Handles PageButton.Click
        DLLWrapper.Wrapper_SetQSFPPageNumber(PageUpDown.Value)
    End Sub
End Class
