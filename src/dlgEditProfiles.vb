Public Class dlgEditProfiles

    ' The profile being edited; its messages take the edits of the button chosen in lstButtons.
    Private Profile As strucProfile
    Private ButtonNr As Integer = -1

    Private Sub dlgEditProfiles_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save the location of the profile editing window; the property writes the setup file.
        EditProfilesWindowPosition = Location
    End Sub

    Private Sub dlgEditProfiles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Recover the location of the profile editing window.
        Location = EditProfilesWindowPosition
        For i As Integer = 1 To NR_BUTTONS
            lstButtons.Items.Add("F" & i)
        Next i
        Profile.Initialize()
        ShowProfile()
        FillProfileList()
    End Sub

    Private Sub FillProfileList()
        Dim strProfiles() As String = Nothing
        GetProfileList(dsProfiles, strProfiles)
        lstProfiles.Items.Clear()
        If Not IsNothing(strProfiles) Then lstProfiles.Items.AddRange(strProfiles)
    End Sub

    Private Sub ShowProfile()
        txtProfileName.Text = Profile.Name
        nudSpeed.Value = Math.Min(Math.Max(Profile.Speed, nudSpeed.Minimum), nudSpeed.Maximum)
        ButtonNr = -1
        lstButtons.SelectedIndex = 0
        If ButtonNr < 0 Then lstButtons_SelectedIndexChanged(lstButtons, EventArgs.Empty) ' F1 was already chosen: no event came
    End Sub

    ''' <summary>
    ''' Stores the label and message boxes into the button chosen last.
    ''' </summary>
    Private Sub KeepButton()
        If ButtonNr >= 0 Then
            Profile.Messages(ButtonNr).ButtonLabel = txtButton.Text
            Profile.Messages(ButtonNr).Message = rtbMessage.Text
        End If
    End Sub

    Private Sub lstButtons_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstButtons.SelectedIndexChanged
        KeepButton()
        ButtonNr = lstButtons.SelectedIndex
        txtButton.Text = Profile.Messages(ButtonNr).ButtonLabel
        rtbMessage.Text = Profile.Messages(ButtonNr).Message
    End Sub

    Private Sub lstProfiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProfiles.SelectedIndexChanged
        If lstProfiles.SelectedIndex < 0 Then Exit Sub
        Dim strError As String = ""
        If Not GetProfile(lstProfiles.Text, Profile, strError) Then
            MsgBox("Error getting profile data!" & vbCrLf & vbCrLf & strError, MsgBoxStyle.Exclamation, "PROFILE DATA ERROR!")
        End If
        ShowProfile()
    End Sub

    Private Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
        lstProfiles.ClearSelected()
        Profile.Initialize()
        ShowProfile()
        txtProfileName.Focus()
    End Sub

    ''' <summary>
    ''' Takes the dialog's fields into the profile. A profile needs a name; without one Nothing is
    ''' saved and the reason is returned.
    ''' </summary>
    Friend Function SaveEditedProfile(Optional ByRef ErrMsg As String = "") As Boolean
        KeepButton()
        Profile.Name = Trim(txtProfileName.Text)
        Profile.Speed = nudSpeed.Value
        If Profile.Name.Length = 0 Then
            ErrMsg = "A profile must have a name before it is saved."
            Return False
        End If
        Return SaveProfile(Profile, dsProfiles, ErrMsg)
    End Function

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim strError As String = ""
        If SaveEditedProfile(strError) Then
            FillProfileList()
            lstProfiles.SelectedItem = Profile.Name
        Else
            MsgBox("Profile not saved!" & vbCrLf & vbCrLf & strError, MsgBoxStyle.Exclamation, "PROFILE NOT SAVED")
        End If
    End Sub

    Private Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If lstProfiles.SelectedIndex < 0 Then Exit Sub
        Dim strError As String = ""
        If Not DeleteProfile(lstProfiles.Text, strError) Then
            MsgBox("Error deleting profile!" & vbCrLf & vbCrLf & strError, MsgBoxStyle.Exclamation, "PROFILE DATA ERROR!")
        End If
        FillProfileList()
        Profile.Initialize()
        ShowProfile()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub rtbMessage_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbMessage.KeyPress
        ' Message text is typed in upper case, as in dlgEditMessage.
        e.KeyChar = UCase(e.KeyChar)
    End Sub

    Private Sub rtbMessage_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbMessage.TextChanged
        HighlightProsigns(rtbMessage)
    End Sub

End Class
