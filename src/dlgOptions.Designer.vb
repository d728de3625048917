<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgOptions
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMyCall = New System.Windows.Forms.Label()
        Me.txtMyCall = New System.Windows.Forms.TextBox()
        Me.lblWinKeyerPort = New System.Windows.Forms.Label()
        Me.cboWinKeyerPort = New System.Windows.Forms.ComboBox()
        Me.cboWinKeyerBaud = New System.Windows.Forms.ComboBox()
        Me.cboWinKeyerParity = New System.Windows.Forms.ComboBox()
        Me.cboWinKeyerDataBits = New System.Windows.Forms.ComboBox()
        Me.cboWinKeyerStopBits = New System.Windows.Forms.ComboBox()
        Me.lblWinKeyerSettings = New System.Windows.Forms.Label()
        Me.lblInputPort = New System.Windows.Forms.Label()
        Me.cboInputPort = New System.Windows.Forms.ComboBox()
        Me.cboInputBaud = New System.Windows.Forms.ComboBox()
        Me.cboInputParity = New System.Windows.Forms.ComboBox()
        Me.cboInputDataBits = New System.Windows.Forms.ComboBox()
        Me.cboInputStopBits = New System.Windows.Forms.ComboBox()
        Me.lblInputSettings = New System.Windows.Forms.Label()
        Me.chkRepeatOn = New System.Windows.Forms.CheckBox()
        Me.lblRepeatDelay = New System.Windows.Forms.Label()
        Me.nudRepeatDelay = New System.Windows.Forms.NumericUpDown()
        Me.chkAlwaysOnTop = New System.Windows.Forms.CheckBox()
        Me.lblSpeedPotMinimum = New System.Windows.Forms.Label()
        Me.nudSpeedPotMinimum = New System.Windows.Forms.NumericUpDown()
        Me.lblSpeedPotRange = New System.Windows.Forms.Label()
        Me.nudSpeedPotRange = New System.Windows.Forms.NumericUpDown()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblMyCall
        '
        Me.lblMyCall.Location = New System.Drawing.Point(12, 15)
        Me.lblMyCall.Name = "lblMyCall"
        Me.lblMyCall.Size = New System.Drawing.Size(130, 17)
        Me.lblMyCall.TabIndex = 0
        Me.lblMyCall.Text = "Your callsign"
        '
        'txtMyCall
        '
        Me.txtMyCall.Location = New System.Drawing.Point(150, 12)
        Me.txtMyCall.Name = "txtMyCall"
        Me.txtMyCall.Size = New System.Drawing.Size(100, 20)
        Me.txtMyCall.TabIndex = 1
        Me.txtMyCall.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'lblWinKeyerPort
        '
        Me.lblWinKeyerPort.Location = New System.Drawing.Point(12, 48)
        Me.lblWinKeyerPort.Name = "lblWinKeyerPort"
        Me.lblWinKeyerPort.Size = New System.Drawing.Size(130, 17)
        Me.lblWinKeyerPort.TabIndex = 2
        Me.lblWinKeyerPort.Text = "WinKeyer port"
        '
        'cboWinKeyerPort
        '
        Me.cboWinKeyerPort.Location = New System.Drawing.Point(150, 45)
        Me.cboWinKeyerPort.Name = "cboWinKeyerPort"
        Me.cboWinKeyerPort.Size = New System.Drawing.Size(100, 21)
        Me.cboWinKeyerPort.TabIndex = 3
        '
        'cboWinKeyerBaud
        '
        Me.cboWinKeyerBaud.Location = New System.Drawing.Point(260, 45)
        Me.cboWinKeyerBaud.Name = "cboWinKeyerBaud"
        Me.cboWinKeyerBaud.Size = New System.Drawing.Size(70, 21)
        Me.cboWinKeyerBaud.TabIndex = 4
        Me.cboWinKeyerBaud.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboWinKeyerParity
        '
        Me.cboWinKeyerParity.Location = New System.Drawing.Point(340, 45)
        Me.cboWinKeyerParity.Name = "cboWinKeyerParity"
        Me.cboWinKeyerParity.Size = New System.Drawing.Size(70, 21)
        Me.cboWinKeyerParity.TabIndex = 5
        Me.cboWinKeyerParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboWinKeyerDataBits
        '
        Me.cboWinKeyerDataBits.Location = New System.Drawing.Point(420, 45)
        Me.cboWinKeyerDataBits.Name = "cboWinKeyerDataBits"
        Me.cboWinKeyerDataBits.Size = New System.Drawing.Size(50, 21)
        Me.cboWinKeyerDataBits.TabIndex = 6
        Me.cboWinKeyerDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboWinKeyerStopBits
        '
        Me.cboWinKeyerStopBits.Location = New System.Drawing.Point(480, 45)
        Me.cboWinKeyerStopBits.Name = "cboWinKeyerStopBits"
        Me.cboWinKeyerStopBits.Size = New System.Drawing.Size(90, 21)
        Me.cboWinKeyerStopBits.TabIndex = 7
        Me.cboWinKeyerStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblWinKeyerSettings
        '
        Me.lblWinKeyerSettings.Location = New System.Drawing.Point(260, 70)
        Me.lblWinKeyerSettings.Name = "lblWinKeyerSettings"
        Me.lblWinKeyerSettings.Size = New System.Drawing.Size(310, 17)
        Me.lblWinKeyerSettings.TabIndex = 8
        Me.lblWinKeyerSettings.Text = "Baud, parity, data bits, stop bits"
        '
        'lblInputPort
        '
        Me.lblInputPort.Location = New System.Drawing.Point(12, 108)
        Me.lblInputPort.Name = "lblInputPort"
        Me.lblInputPort.Size = New System.Drawing.Size(130, 17)
        Me.lblInputPort.TabIndex = 9
        Me.lblInputPort.Text = "Input port"
        '
        'cboInputPort
        '
        Me.cboInputPort.Location = New System.Drawing.Point(150, 105)
        Me.cboInputPort.Name = "cboInputPort"
        Me.cboInputPort.Size = New System.Drawing.Size(100, 21)
        Me.cboInputPort.TabIndex = 10
        '
        'cboInputBaud
        '
        Me.cboInputBaud.Location = New System.Drawing.Point(260, 105)
        Me.cboInputBaud.Name = "cboInputBaud"
        Me.cboInputBaud.Size = New System.Drawing.Size(70, 21)
        Me.cboInputBaud.TabIndex = 11
        Me.cboInputBaud.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboInputParity
        '
        Me.cboInputParity.Location = New System.Drawing.Point(340, 105)
        Me.cboInputParity.Name = "cboInputParity"
        Me.cboInputParity.Size = New System.Drawing.Size(70, 21)
        Me.cboInputParity.TabIndex = 12
        Me.cboInputParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboInputDataBits
        '
        Me.cboInputDataBits.Location = New System.Drawing.Point(420, 105)
        Me.cboInputDataBits.Name = "cboInputDataBits"
        Me.cboInputDataBits.Size = New System.Drawing.Size(50, 21)
        Me.cboInputDataBits.TabIndex = 13
        Me.cboInputDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cboInputStopBits
        '
        Me.cboInputStopBits.Location = New System.Drawing.Point(480, 105)
        Me.cboInputStopBits.Name = "cboInputStopBits"
        Me.cboInputStopBits.Size = New System.Drawing.Size(90, 21)
        Me.cboInputStopBits.TabIndex = 14
        Me.cboInputStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblInputSettings
        '
        Me.lblInputSettings.Location = New System.Drawing.Point(260, 130)
        Me.lblInputSettings.Name = "lblInputSettings"
        Me.lblInputSettings.Size = New System.Drawing.Size(310, 17)
        Me.lblInputSettings.TabIndex = 15
        Me.lblInputSettings.Text = "Baud, parity, data bits, stop bits"
        '
        'chkRepeatOn
        '
        Me.chkRepeatOn.Location = New System.Drawing.Point(12, 165)
        Me.chkRepeatOn.Name = "chkRepeatOn"
        Me.chkRepeatOn.Size = New System.Drawing.Size(130, 20)
        Me.chkRepeatOn.TabIndex = 16
        Me.chkRepeatOn.Text = "Repeat on"
        '
        'lblRepeatDelay
        '
        Me.lblRepeatDelay.Location = New System.Drawing.Point(150, 168)
        Me.lblRepeatDelay.Name = "lblRepeatDelay"
        Me.lblRepeatDelay.Size = New System.Drawing.Size(150, 17)
        Me.lblRepeatDelay.TabIndex = 17
        Me.lblRepeatDelay.Text = "Repeat delay (seconds)"
        '
        'nudRepeatDelay
        '
        Me.nudRepeatDelay.Location = New System.Drawing.Point(310, 165)
        Me.nudRepeatDelay.Name = "nudRepeatDelay"
        Me.nudRepeatDelay.Size = New System.Drawing.Size(60, 20)
        Me.nudRepeatDelay.TabIndex = 18
        Me.nudRepeatDelay.Maximum = New Decimal(99)
        '
        'chkAlwaysOnTop
        '
        Me.chkAlwaysOnTop.Location = New System.Drawing.Point(12, 195)
        Me.chkAlwaysOnTop.Name = "chkAlwaysOnTop"
        Me.chkAlwaysOnTop.Size = New System.Drawing.Size(130, 20)
        Me.chkAlwaysOnTop.TabIndex = 19
        Me.chkAlwaysOnTop.Text = "Always on top"
        '
        'lblSpeedPotMinimum
        '
        Me.lblSpeedPotMinimum.Location = New System.Drawing.Point(12, 228)
        Me.lblSpeedPotMinimum.Name = "lblSpeedPotMinimum"
        Me.lblSpeedPotMinimum.Size = New System.Drawing.Size(180, 17)
        Me.lblSpeedPotMinimum.TabIndex = 20
        Me.lblSpeedPotMinimum.Text = "Speed pot minimum (wpm)"
        '
        'nudSpeedPotMinimum
        '
        Me.nudSpeedPotMinimum.Location = New System.Drawing.Point(200, 225)
        Me.nudSpeedPotMinimum.Name = "nudSpeedPotMinimum"
        Me.nudSpeedPotMinimum.Size = New System.Drawing.Size(60, 20)
        Me.nudSpeedPotMinimum.TabIndex = 21
        Me.nudSpeedPotMinimum.Minimum = New Decimal(5)
        Me.nudSpeedPotMinimum.Maximum = New Decimal(99)
        '
        'lblSpeedPotRange
        '
        Me.lblSpeedPotRange.Location = New System.Drawing.Point(280, 228)
        Me.lblSpeedPotRange.Name = "lblSpeedPotRange"
        Me.lblSpeedPotRange.Size = New System.Drawing.Size(150, 17)
        Me.lblSpeedPotRange.TabIndex = 22
        Me.lblSpeedPotRange.Text = "Speed pot range (wpm)"
        '
        'nudSpeedPotRange
        '
        Me.nudSpeedPotRange.Location = New System.Drawing.Point(440, 225)
        Me.nudSpeedPotRange.Name = "nudSpeedPotRange"
        Me.nudSpeedPotRange.Size = New System.Drawing.Size(60, 20)
        Me.nudSpeedPotRange.TabIndex = 23
        Me.nudSpeedPotRange.Maximum = New Decimal(63)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(414, 265)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 24
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(495, 265)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 25
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'dlgOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(582, 300)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "MorseKeyerEL - Options"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.BackColor = System.Drawing.Color.Khaki
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblMyCall)
        Me.Controls.Add(Me.txtMyCall)
        Me.Controls.Add(Me.lblWinKeyerPort)
        Me.Controls.Add(Me.cboWinKeyerPort)
        Me.Controls.Add(Me.cboWinKeyerBaud)
        Me.Controls.Add(Me.cboWinKeyerParity)
        Me.Controls.Add(Me.cboWinKeyerDataBits)
        Me.Controls.Add(Me.cboWinKeyerStopBits)
        Me.Controls.Add(Me.lblWinKeyerSettings)
        Me.Controls.Add(Me.lblInputPort)
        Me.Controls.Add(Me.cboInputPort)
        Me.Controls.Add(Me.cboInputBaud)
        Me.Controls.Add(Me.cboInputParity)
        Me.Controls.Add(Me.cboInputDataBits)
        Me.Controls.Add(Me.cboInputStopBits)
        Me.Controls.Add(Me.lblInputSettings)
        Me.Controls.Add(Me.chkRepeatOn)
        Me.Controls.Add(Me.lblRepeatDelay)
        Me.Controls.Add(Me.nudRepeatDelay)
        Me.Controls.Add(Me.chkAlwaysOnTop)
        Me.Controls.Add(Me.lblSpeedPotMinimum)
        Me.Controls.Add(Me.nudSpeedPotMinimum)
        Me.Controls.Add(Me.lblSpeedPotRange)
        Me.Controls.Add(Me.nudSpeedPotRange)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Name = "dlgOptions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblMyCall As System.Windows.Forms.Label
    Friend WithEvents txtMyCall As System.Windows.Forms.TextBox
    Friend WithEvents lblWinKeyerPort As System.Windows.Forms.Label
    Friend WithEvents cboWinKeyerPort As System.Windows.Forms.ComboBox
    Friend WithEvents cboWinKeyerBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cboWinKeyerParity As System.Windows.Forms.ComboBox
    Friend WithEvents cboWinKeyerDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents cboWinKeyerStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblWinKeyerSettings As System.Windows.Forms.Label
    Friend WithEvents lblInputPort As System.Windows.Forms.Label
    Friend WithEvents cboInputPort As System.Windows.Forms.ComboBox
    Friend WithEvents cboInputBaud As System.Windows.Forms.ComboBox
    Friend WithEvents cboInputParity As System.Windows.Forms.ComboBox
    Friend WithEvents cboInputDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents cboInputStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents lblInputSettings As System.Windows.Forms.Label
    Friend WithEvents chkRepeatOn As System.Windows.Forms.CheckBox
    Friend WithEvents lblRepeatDelay As System.Windows.Forms.Label
    Friend WithEvents nudRepeatDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAlwaysOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents lblSpeedPotMinimum As System.Windows.Forms.Label
    Friend WithEvents nudSpeedPotMinimum As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblSpeedPotRange As System.Windows.Forms.Label
    Friend WithEvents nudSpeedPotRange As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
