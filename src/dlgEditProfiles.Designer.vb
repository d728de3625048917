<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgEditProfiles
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
        Me.lblProfiles = New System.Windows.Forms.Label()
        Me.lstProfiles = New System.Windows.Forms.ListBox()
        Me.lblProfileName = New System.Windows.Forms.Label()
        Me.txtProfileName = New System.Windows.Forms.TextBox()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.nudSpeed = New System.Windows.Forms.NumericUpDown()
        Me.lblButtons = New System.Windows.Forms.Label()
        Me.lstButtons = New System.Windows.Forms.ListBox()
        Me.lblButton = New System.Windows.Forms.Label()
        Me.txtButton = New System.Windows.Forms.TextBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.rtbMessage = New System.Windows.Forms.RichTextBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProfiles
        '
        Me.lblProfiles.Location = New System.Drawing.Point(12, 9)
        Me.lblProfiles.Name = "lblProfiles"
        Me.lblProfiles.Size = New System.Drawing.Size(150, 17)
        Me.lblProfiles.TabIndex = 0
        Me.lblProfiles.Text = "Profiles"
        '
        'lstProfiles
        '
        Me.lstProfiles.Location = New System.Drawing.Point(12, 29)
        Me.lstProfiles.Name = "lstProfiles"
        Me.lstProfiles.Size = New System.Drawing.Size(150, 251)
        Me.lstProfiles.TabIndex = 1
        '
        'lblProfileName
        '
        Me.lblProfileName.Location = New System.Drawing.Point(180, 9)
        Me.lblProfileName.Name = "lblProfileName"
        Me.lblProfileName.Size = New System.Drawing.Size(150, 17)
        Me.lblProfileName.TabIndex = 2
        Me.lblProfileName.Text = "Profile Name"
        '
        'txtProfileName
        '
        Me.txtProfileName.Location = New System.Drawing.Point(180, 29)
        Me.txtProfileName.Name = "txtProfileName"
        Me.txtProfileName.Size = New System.Drawing.Size(200, 20)
        Me.txtProfileName.TabIndex = 3
        '
        'lblSpeed
        '
        Me.lblSpeed.Location = New System.Drawing.Point(400, 9)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(150, 17)
        Me.lblSpeed.TabIndex = 4
        Me.lblSpeed.Text = "Default Speed (wpm)"
        '
        'nudSpeed
        '
        Me.nudSpeed.Location = New System.Drawing.Point(400, 29)
        Me.nudSpeed.Name = "nudSpeed"
        Me.nudSpeed.Size = New System.Drawing.Size(60, 20)
        Me.nudSpeed.TabIndex = 5
        Me.nudSpeed.Minimum = New Decimal(5)
        Me.nudSpeed.Maximum = New Decimal(99)
        Me.nudSpeed.Value = New Decimal(20)
        '
        'lblButtons
        '
        Me.lblButtons.Location = New System.Drawing.Point(180, 60)
        Me.lblButtons.Name = "lblButtons"
        Me.lblButtons.Size = New System.Drawing.Size(60, 17)
        Me.lblButtons.TabIndex = 6
        Me.lblButtons.Text = "Button"
        '
        'lstButtons
        '
        Me.lstButtons.Location = New System.Drawing.Point(180, 80)
        Me.lstButtons.Name = "lstButtons"
        Me.lstButtons.Size = New System.Drawing.Size(60, 160)
        Me.lstButtons.TabIndex = 7
        '
        'lblButton
        '
        Me.lblButton.Location = New System.Drawing.Point(260, 60)
        Me.lblButton.Name = "lblButton"
        Me.lblButton.Size = New System.Drawing.Size(150, 17)
        Me.lblButton.TabIndex = 8
        Me.lblButton.Text = "Button Label"
        '
        'txtButton
        '
        Me.txtButton.Location = New System.Drawing.Point(260, 80)
        Me.txtButton.Name = "txtButton"
        Me.txtButton.Size = New System.Drawing.Size(150, 20)
        Me.txtButton.TabIndex = 9
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(260, 110)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(150, 17)
        Me.lblMessage.TabIndex = 10
        Me.lblMessage.Text = "Message"
        '
        'rtbMessage
        '
        Me.rtbMessage.Location = New System.Drawing.Point(260, 130)
        Me.rtbMessage.Name = "rtbMessage"
        Me.rtbMessage.Size = New System.Drawing.Size(348, 110)
        Me.rtbMessage.TabIndex = 11
        Me.rtbMessage.Font = New System.Drawing.Font("Arial", 12.0!)
        '
        'btnNew
        '
        Me.btnNew.Location = New System.Drawing.Point(180, 290)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(75, 23)
        Me.btnNew.TabIndex = 12
        Me.btnNew.Text = "New"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(261, 290)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 13
        Me.btnSave.Text = "Save"
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(342, 290)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(75, 23)
        Me.btnDelete.TabIndex = 14
        Me.btnDelete.Text = "Delete"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(533, 290)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 15
        Me.btnClose.Text = "Close"
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'dlgEditProfiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(620, 330)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "MorseKeyerEL - Edit Profiles"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.BackColor = System.Drawing.Color.Khaki
        Me.CancelButton = Me.btnClose
        Me.Controls.Add(Me.lblProfiles)
        Me.Controls.Add(Me.lstProfiles)
        Me.Controls.Add(Me.lblProfileName)
        Me.Controls.Add(Me.txtProfileName)
        Me.Controls.Add(Me.lblSpeed)
        Me.Controls.Add(Me.nudSpeed)
        Me.Controls.Add(Me.lblButtons)
        Me.Controls.Add(Me.lstButtons)
        Me.Controls.Add(Me.lblButton)
        Me.Controls.Add(Me.txtButton)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.rtbMessage)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "dlgEditProfiles"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProfiles As System.Windows.Forms.Label
    Friend WithEvents lstProfiles As System.Windows.Forms.ListBox
    Friend WithEvents lblProfileName As System.Windows.Forms.Label
    Friend WithEvents txtProfileName As System.Windows.Forms.TextBox
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents nudSpeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblButtons As System.Windows.Forms.Label
    Friend WithEvents lstButtons As System.Windows.Forms.ListBox
    Friend WithEvents lblButton As System.Windows.Forms.Label
    Friend WithEvents txtButton As System.Windows.Forms.TextBox
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents rtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
