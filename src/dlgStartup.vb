Public Class dlgStartup

    Private Sub dlgStartup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        cboPort.Items.Clear()
        For i As Integer = 1 To 99
            cboPort.Items.Add("COM" & i)
        Next i
        cboPort.SelectedItem = UCase(WinKeyerPort)
        txtCall.Text = MyCall
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' The start-up loop shows this dialog again while the port or the callsign is missing.
        If cboPort.SelectedIndex >= 0 Then WinKeyerPort = cboPort.Text
        MyCall = Trim(txtCall.Text)
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

End Class
