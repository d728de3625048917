Public Class frmAboutWithDonations

    ''' <summary>
    ''' When set, the screen closes itself a few seconds after it is shown.
    ''' </summary>
    Friend AutoClose As Boolean = False

    Private Sub frmAboutWithDonations_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblName.Text = MyName
        lblVersion.Text = "Version " & MyVersion
        lblCopyright.Text = MyCopyright
        tmrAutoClose.Enabled = AutoClose
    End Sub

    Private Sub tmrAutoClose_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrAutoClose.Tick
        tmrAutoClose.Enabled = False
        Close()
    End Sub

End Class
