Public Class frmSplash

    ''' <summary>
    ''' Shows the splash screen with the program's name, version, description and copyright. A modal
    ''' splash waits to be closed; otherwise it stays up while start-up goes on, after being shown
    ''' for at least DisplaySeconds. The caller closes it with Close.
    ''' </summary>
    Friend Sub Display(ByVal AppName As String, ByVal Version As String, ByVal Description As String, ByVal Copyright As String, ByVal DisplaySeconds As Integer, ByVal Modal As Boolean, ByVal OnTop As Boolean)
        lblName.Text = AppName
        lblVersion.Text = Version
        lblDescription.Text = Description
        lblCopyright.Text = Copyright
        TopMost = OnTop
        If Modal Then
            ShowDialog()
        Else
            Show()
            Refresh()
            TimeDelay(DisplaySeconds, True)
        End If
    End Sub

End Class
