<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgStartup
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
        Me.lblPort = New System.Windows.Forms.Label()
        Me.cboPort = New System.Windows.Forms.ComboBox()
        Me.lblCall = New System.Windows.Forms.Label()
        Me.txtCall = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblPort
        '
        Me.lblPort.Location = New System.Drawing.Point(12, 15)
        Me.lblPort.Name = "lblPort"
        Me.lblPort.Size = New System.Drawing.Size(120, 17)
        Me.lblPort.TabIndex = 0
        Me.lblPort.Text = "WinKeyer port"
        '
        'cboPort
        '
        Me.cboPort.Location = New System.Drawing.Point(140, 12)
        Me.cboPort.Name = "cboPort"
        Me.cboPort.Size = New System.Drawing.Size(100, 21)
        Me.cboPort.TabIndex = 1
        Me.cboPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblCall
        '
        Me.lblCall.Location = New System.Drawing.Point(12, 50)
        Me.lblCall.Name = "lblCall"
        Me.lblCall.Size = New System.Drawing.Size(120, 17)
        Me.lblCall.TabIndex = 2
        Me.lblCall.Text = "Your callsign"
        '
        'txtCall
        '
        Me.txtCall.Location = New System.Drawing.Point(140, 47)
        Me.txtCall.Name = "txtCall"
        Me.txtCall.Size = New System.Drawing.Size(100, 20)
        Me.txtCall.TabIndex = 3
        Me.txtCall.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(132, 100)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(213, 100)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'dlgStartup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 140)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Text = "MorseKeyerEL - Start-up"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.BackColor = System.Drawing.Color.Khaki
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.cboPort)
        Me.Controls.Add(Me.lblCall)
        Me.Controls.Add(Me.txtCall)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Name = "dlgStartup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents cboPort As System.Windows.Forms.ComboBox
    Friend WithEvents lblCall As System.Windows.Forms.Label
    Friend WithEvents txtCall As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
