''' <summary>
''' Lets the user view and change the program's settings: callsign, the WinKeyer and input serial
''' ports with their line settings, message repeat, always on top and the speed pot range. On load
''' it fills every list with its choices, then shows the current values taken from the shared
''' settings. OK checks both port names first and, only when they pass, writes every setting back
''' and closes with DialogResult OK. Cancel closes without writing anything, and the window's
''' location is kept on each close.
''' </summary>
Public Class dlgOptions

    Private Sub dlgOptions_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Save the location of the options window; the property writes the setup file.
        OptionsWindowPosition = Location
    End Sub

    Private Sub dlgOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Recover the location of the options window.
        Location = OptionsWindowPosition
        ' None goes only into the input port list, so its first item means no input port, while
        ' the WinKeyer list starts at COM1.
        cboInputPort.Items.Add("None")
        For i As Integer = 1 To 99
            cboWinKeyerPort.Items.Add("COM" & i)
            cboInputPort.Items.Add("COM" & i)
        Next i
        ' Both ports are offered the same choices, so each loop fills the WinKeyer box and the
        ' input box of one setting together.
        For Each cbo As ComboBox In New ComboBox() {cboWinKeyerBaud, cboInputBaud}
            cbo.Items.AddRange(New Object() {1200, 2400, 4800, 9600, 19200, 38400, 57600, 115200})
        Next cbo
        For Each cbo As ComboBox In New ComboBox() {cboWinKeyerParity, cboInputParity}
            cbo.Items.AddRange(System.Enum.GetNames(GetType(IO.Ports.Parity)))
        Next cbo
        For Each cbo As ComboBox In New ComboBox() {cboWinKeyerDataBits, cboInputDataBits}
            cbo.Items.AddRange(New Object() {5, 6, 7, 8})
        Next cbo
        For Each cbo As ComboBox In New ComboBox() {cboWinKeyerStopBits, cboInputStopBits}
            ' Stop bits and parity are listed by their enum names, which ShowPortInfo selects
            ' through ToString and PortInfoShown passes back as text.
            cbo.Items.AddRange(New Object() {IO.Ports.StopBits.One.ToString, IO.Ports.StopBits.OnePointFive.ToString, IO.Ports.StopBits.Two.ToString})
        Next cbo

        txtMyCall.Text = MyCall
        ' Setting Text rather than SelectedItem shows the stored port name even when it is not one
        ' of the listed items.
        cboWinKeyerPort.Text = WinKeyerPort
        ShowPortInfo(WinKeyerPortInfo, cboWinKeyerBaud, cboWinKeyerParity, cboWinKeyerDataBits, cboWinKeyerStopBits)
        cboInputPort.Text = InputPort
        ShowPortInfo(InputPortInfo, cboInputBaud, cboInputParity, cboInputDataBits, cboInputStopBits)
        chkRepeatOn.Checked = RepeatOn
        ' Each value is clamped into its spinner's range before it is set, because setting Value
        ' outside Minimum to Maximum throws; with a Minimum of 1, a stored 0 would show as 1.
        nudRepeatDelay.Value = Math.Min(Math.Max(RepeatDelay, nudRepeatDelay.Minimum), nudRepeatDelay.Maximum)
        chkAlwaysOnTop.Checked = AlwaysOnTop
        nudSpeedPotMinimum.Value = Math.Min(Math.Max(SpeedPotMinimum, nudSpeedPotMinimum.Minimum), nudSpeedPotMinimum.Maximum)
        nudSpeedPotRange.Value = Math.Min(Math.Max(SpeedPotRange, nudSpeedPotRange.Minimum), nudSpeedPotRange.Maximum)
    End Sub

    Private Sub ShowPortInfo(ByVal PortInfo As strucCOMportInfo, ByVal cboBaud As ComboBox, ByVal cboParity As ComboBox, ByVal cboDataBits As ComboBox, ByVal cboStopBits As ComboBox)
        ' Baud and data bits are matched against the Integer items, and parity and stop bits
        ' against the enum names.
        cboBaud.SelectedItem = PortInfo.Baud
        cboParity.SelectedItem = PortInfo.Parity.ToString
        cboDataBits.SelectedItem = PortInfo.DataBits
        cboStopBits.SelectedItem = PortInfo.StopBits.ToString
    End Sub

    Private Function PortInfoShown(ByVal cboBaud As ComboBox, ByVal cboParity As ComboBox, ByVal cboDataBits As ComboBox, ByVal cboStopBits As ComboBox) As strucCOMportInfo
        ' The four box texts are joined as baud, parity, data bits and stop bits, for example
        ' "9600,None,8,One", which COMportInfoFromString turns back into port settings.
        Return COMportInfoFromString(Join(New String() {cboBaud.Text, cboParity.Text, cboDataBits.Text, cboStopBits.Text}, ","))
    End Function

    ''' <summary>
    ''' Checks the port names shown: the WinKeyer port must be COMn, the input port COMn or None.
    ''' </summary>
    Friend Function PortsAreValid(Optional ByRef ErrMsg As String = "") As Boolean
        If Not IsValidPortName(cboWinKeyerPort.Text) Then
            ErrMsg = "'" & cboWinKeyerPort.Text & "' is not a valid WinKeyer port name (COM1 to COM99)."
        ElseIf cboInputPort.Text <> "None" And Not IsValidPortName(cboInputPort.Text) Then
            ErrMsg = "'" & cboInputPort.Text & "' is not a valid input port name (None, or COM1 to COM99)."
        Else
            Return True
        End If
        ' Both failing branches end here, with ErrMsg already set.
        Return False
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim strError As String = ""
        ' Validation comes before any setting is written, so a bad port name leaves every setting
        ' unchanged and the dialog open.
        If Not PortsAreValid(strError) Then
            MsgBox(strError, MsgBoxStyle.Exclamation, "INVALID PORT NAME")
            Exit Sub
        End If
        MyCall = Trim(txtMyCall.Text)
        ' Port names are kept in upper case, so a typed com5 is stored as COM5.
        WinKeyerPort = UCase(cboWinKeyerPort.Text)
        WinKeyerPortInfo = PortInfoShown(cboWinKeyerBaud, cboWinKeyerParity, cboWinKeyerDataBits, cboWinKeyerStopBits)
        InputPort = If(cboInputPort.Text = "None", "None", UCase(cboInputPort.Text))
        InputPortInfo = PortInfoShown(cboInputBaud, cboInputParity, cboInputDataBits, cboInputStopBits)
        RepeatOn = chkRepeatOn.Checked
        RepeatDelay = nudRepeatDelay.Value
        AlwaysOnTop = chkAlwaysOnTop.Checked
        SpeedPotMinimum = nudSpeedPotMinimum.Value
        SpeedPotRange = nudSpeedPotRange.Value
        ' DialogResult OK lets the caller of ShowDialog tell a save apart from Cancel or from
        ' closing the window.
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

End Class
