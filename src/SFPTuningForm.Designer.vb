<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SFPTuningForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DeviceComboBox = New System.Windows.Forms.ComboBox()
        Me.RegisterLabel = New System.Windows.Forms.Label()
        Me.RegisterUpDown = New System.Windows.Forms.NumericUpDown()
        Me.CountLabel = New System.Windows.Forms.Label()
        Me.CountUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.ValueUpDown = New System.Windows.Forms.NumericUpDown()
        Me.PageLabel = New System.Windows.Forms.Label()
        Me.PageUpDown = New System.Windows.Forms.NumericUpDown()
        Me.ReadButton = New System.Windows.Forms.Button()
        Me.WriteButton = New System.Windows.Forms.Button()
        Me.SFPButton = New System.Windows.Forms.Button()
        Me.QSFPButton = New System.Windows.Forms.Button()
        Me.PageButton = New System.Windows.Forms.Button()
        Me.OutputTextBox = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'DeviceComboBox
        '
        Me.DeviceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DeviceComboBox.Items.AddRange(New Object() {"SFP A0h", "SFP A2h", "STARpod"})
        Me.DeviceComboBox.Location = New System.Drawing.Point(12, 12)
        Me.DeviceComboBox.Name = "DeviceComboBox"
        Me.DeviceComboBox.Size = New System.Drawing.Size(120, 21)
        Me.DeviceComboBox.SelectedIndex = 0
        '
        'RegisterLabel
        '
        Me.RegisterLabel.Location = New System.Drawing.Point(12, 42)
        Me.RegisterLabel.Name = "RegisterLabel"
        Me.RegisterLabel.Size = New System.Drawing.Size(60, 20)
        Me.RegisterLabel.Text = "Register"
        '
        'RegisterUpDown
        '
        Me.RegisterUpDown.Location = New System.Drawing.Point(72, 40)
        Me.RegisterUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.RegisterUpDown.Name = "RegisterUpDown"
        Me.RegisterUpDown.Size = New System.Drawing.Size(60, 20)
        '
        'CountLabel
        '
        Me.CountLabel.Location = New System.Drawing.Point(12, 68)
        Me.CountLabel.Name = "CountLabel"
        Me.CountLabel.Size = New System.Drawing.Size(60, 20)
        Me.CountLabel.Text = "Count"
        '
        'CountUpDown
        '
        Me.CountUpDown.Location = New System.Drawing.Point(72, 66)
        Me.CountUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.CountUpDown.Name = "CountUpDown"
        Me.CountUpDown.Size = New System.Drawing.Size(60, 20)
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(12, 94)
        Me.ValueLabel.Name = "ValueLabel"
        Me.ValueLabel.Size = New System.Drawing.Size(60, 20)
        Me.ValueLabel.Text = "Value"
        '
        'ValueUpDown
        '
        Me.ValueUpDown.Location = New System.Drawing.Point(72, 92)
        Me.ValueUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.ValueUpDown.Name = "ValueUpDown"
        Me.ValueUpDown.Size = New System.Drawing.Size(60, 20)
        '
        'PageLabel
        '
        Me.PageLabel.Location = New System.Drawing.Point(12, 120)
        Me.PageLabel.Name = "PageLabel"
        Me.PageLabel.Size = New System.Drawing.Size(60, 20)
        Me.PageLabel.Text = "Page"
        '
        'PageUpDown
        '
        Me.PageUpDown.Location = New System.Drawing.Point(72, 118)
        Me.PageUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.PageUpDown.Name = "PageUpDown"
        Me.PageUpDown.Size = New System.Drawing.Size(60, 20)
        '
        'ReadButton
        '
        Me.ReadButton.Location = New System.Drawing.Point(12, 150)
        Me.ReadButton.Name = "ReadButton"
        Me.ReadButton.Size = New System.Drawing.Size(120, 23)
        Me.ReadButton.Text = "Read"
        '
        'WriteButton
        '
        Me.WriteButton.Location = New System.Drawing.Point(12, 179)
        Me.WriteButton.Name = "WriteButton"
        Me.WriteButton.Size = New System.Drawing.Size(120, 23)
        Me.WriteButton.Text = "Write"
        '
        'SFPButton
        '
        Me.SFPButton.Location = New System.Drawing.Point(12, 208)
        Me.SFPButton.Name = "SFPButton"
        Me.SFPButton.Size = New System.Drawing.Size(120, 23)
        Me.SFPButton.Text = "Switches to SFP"
        '
        'QSFPButton
        '
        Me.QSFPButton.Location = New System.Drawing.Point(12, 237)
        Me.QSFPButton.Name = "QSFPButton"
        Me.QSFPButton.Size = New System.Drawing.Size(120, 23)
        Me.QSFPButton.Text = "Switches to QSFP"
        '
        'PageButton
        '
        Me.PageButton.Location = New System.Drawing.Point(12, 266)
        Me.PageButton.Name = "PageButton"
        Me.PageButton.Size = New System.Drawing.Size(120, 23)
        Me.PageButton.Text = "Set QSFP page"
        '
        'OutputTextBox
        '
        Me.OutputTextBox.Location = New System.Drawing.Point(144, 12)
        Me.OutputTextBox.Multiline = True
        Me.OutputTextBox.Name = "OutputTextBox"
        Me.OutputTextBox.ReadOnly = True
        Me.OutputTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.OutputTextBox.Size = New System.Drawing.Size(160, 277)
        '
        'SFPTuningForm
        '
        Me.ClientSize = New System.Drawing.Size(316, 301)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.DeviceComboBox, Me.RegisterLabel, Me.RegisterUpDown, Me.CountLabel, Me.CountUpDown, Me.ValueLabel, Me.ValueUpDown, Me.PageLabel, Me.PageUpDown, Me.ReadButton, Me.WriteButton, Me.SFPButton, Me.QSFPButton, Me.PageButton, Me.OutputTextBox})
        Me.Name = "SFPTuningForm"
        Me.Text = "SFPTuning"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DeviceComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents RegisterLabel As System.Windows.Forms.Label
    Friend WithEvents RegisterUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents CountUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ValueLabel As System.Windows.Forms.Label
    Friend WithEvents ValueUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents PageLabel As System.Windows.Forms.Label
    Friend WithEvents PageUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents ReadButton As System.Windows.Forms.Button
    Friend WithEvents WriteButton As System.Windows.Forms.Button
    Friend WithEvents SFPButton As System.Windows.Forms.Button
    Friend WithEvents QSFPButton As System.Windows.Forms.Button
    Friend WithEvents PageButton As System.Windows.Forms.Button
    Friend WithEvents OutputTextBox As System.Windows.Forms.TextBox
End Class
