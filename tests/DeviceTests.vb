' Each test reaches the one STARpod stand-in that stubs/with-starpod started as the program does:
' DLLWrapper, the WMI stand-in's GetObject, SERIAL_PORTS, then OpticsDevice.InitDevice. The tests
' share it, so each sets the switches and page that it needs.
Public Class DeviceTests
    Shared Sub New()
        ' The shared constructor runs once, before any test in the class touches the device.
        DLLWrapper.Wrapper_InitOpticsLibrary()
    End Sub

    ''' <summary>
    ''' Returns the same 257-entry array the form prints, with registers at their addresses and the
    ''' status at index 256.
    ''' </summary>
    Private Function Access(DevID As Byte, ReadWrite As Byte, SFPDevAddress As Byte, IntAdd As Byte, Optional DataToWrite As Byte = 0, Optional BytesToRead As Byte = 1) As Byte()
        Return DLLWrapper.Wrapper_AccessDevice(DevID, ReadWrite, SFPDevAddress, 0, IntAdd, DataToWrite, BytesToRead)
    End Function

    <Fact>
    Public Sub MainWindowWritesAndReadsARegister()
        Using Form As New SFPTuningForm()
            Form.Show()
            ' Index 1 is SFP A2h, which answers only after SFPButton sets the switches to SFP.
            Form.DeviceComboBox.SelectedIndex = 1
            Form.SFPButton.PerformClick()
            Form.RegisterUpDown.Value = &H40
            Form.ValueUpDown.Value = &H5C
            Form.WriteButton.PerformClick()
            Assert.Equal("Status: 01", Form.OutputTextBox.Text)
            Form.CountUpDown.Value = 1
            Form.ReadButton.PerformClick()
            Assert.Equal("40: 5C" & vbCrLf & "Status: 01", Form.OutputTextBox.Text)
            Form.QSFPButton.PerformClick()
            ' The same write fails once the switches are at QSFP, so the status turns to F0.
            Form.WriteButton.PerformClick()
            Assert.Equal("Status: F0", Form.OutputTextBox.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ReadsStoreEachValueAtItsRegisterAddress()
        DLLWrapper.Wrapper_SetQSFPPageNumber(0)
        Access(0, 1, 0, 254, &H11)
        Access(0, 1, 0, 255, &H22)
        ' Only 254 and 255 are filled by this read; the assertion expects index 253 to hold &HA5.
        Dim ReceLine = Access(0, 0, 0, 254, BytesToRead:=2)
        Assert.Equal(New Byte() {&HA5, &H11, &H22, 1}, {ReceLine(253), ReceLine(254), ReceLine(255), ReceLine(256)})
        Assert.Equal(&H22, Access(1, 0, 0, 255)(255))

        ' The STARpod's registers and the module's A0h share one device.
        Access(1, 1, 0, 0, &H33)
        ' Count 0 fills all of 0 to 255, so register 0 and the earlier 255 both show.
        ReceLine = Access(1, 0, 0, 0, BytesToRead:=0)
        Assert.Equal(New Byte() {&H33, &H22, 1}, {ReceLine(0), ReceLine(255), ReceLine(256)})
    End Sub

    <Fact>
    Public Sub WritesToSFPA2hAndSTARpodReadBack()
        DLLWrapper.Wrapper_SetAllSwitchesToSFP()
        Assert.Equal(1, Access(0, 1, 1, 20, &H3C)(256))
        Assert.Equal(&H3C, Access(0, 0, 1, 20)(20))
        Assert.Equal(1, Access(1, 1, 0, 21, &H4D)(256))
        Assert.Equal(&H4D, Access(1, 0, 0, 21)(21))
    End Sub

    <Fact>
    Public Sub A2hAnswersOnlyWhileSwitchesAreAtSFP()
        DLLWrapper.Wrapper_SetAllSwitchesToQSFP()
        ' F0 is the status for a write that A2h does not answer.
        Assert.Equal(&HF0, Access(0, 1, 1, 30, 1)(256))
        DLLWrapper.Wrapper_SetAllSwitchesToSFP()
        Assert.Equal(1, Access(0, 1, 1, 30, 1)(256))
    End Sub

    <Fact>
    Public Sub QSFPPageSelectsUpperRegisters()
        ' The page chooses which copy of registers 128 to 255 is used, so a value written on page
        ' 1 is not read back on page 0.
        DLLWrapper.Wrapper_SetQSFPPageNumber(1)
        Access(0, 1, 0, 200, &H77)
        Assert.Equal(&H77, Access(0, 0, 0, 200)(200))
        DLLWrapper.Wrapper_SetQSFPPageNumber(0)
        Assert.NotEqual(&H77, Access(0, 0, 0, 200)(200))
    End Sub

    <Fact>
    Public Sub InitDeviceReturns1ForAPortThatCannotBeOpenedAndTimesOutOnOneThatDoesNotAnswer()
        Assert.Equal(1, New OpticsDevice().InitDevice("COM99"))
        ' A new pseudo-terminal that nothing answers on, as a STARpod that stops answering.
        Dim Init = Task.Run(Function() New OpticsDevice().InitDevice("/dev/ptmx"))
        Assert.IsType(Of TimeoutException)(Assert.Throws(Of AggregateException)(Function() Init.Wait(5000)).InnerException)
    End Sub
End Class
