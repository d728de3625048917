''' <summary>
''' The main window's jobs, run through the program's own handlers against the WinKeyer stand-in.
''' </summary>
Public Class MainWindowTests
    Implements IClassFixture(Of KeyerFixture)

    ''' <summary>
    ''' The class fixture is shared by every test in this class, so the form, the module state and
    ''' the keyer log carry over between tests. Each test therefore takes K.Lines.Length first and
    ''' looks only at the lines logged after it.
    ''' </summary>
    Private ReadOnly K As KeyerFixture

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this constructor runs before each test and
    ''' puts the shared form back into a known state.
    ''' </summary>
    Public Sub New(ByVal fixture As KeyerFixture)
        K = fixture
        ' Each job starts from the Test profile, with nothing being sent.
        K.CallForm("StopSending")
        ' Job5 expects "DL1ABC" and "HANS" in expanded messages and Job11 clears both fields, so
        ' they are set again for each test.
        K.Run(Sub()
                  K.Form.txtCall.Text = "DL1ABC"
                  K.Form.txtName.Text = "HANS"
              End Sub)
        ' Other tests switch to Default or Sprint, or edit Test, so the Test profile is chosen and
        ' applied again.
        SelectProfile("Test")
    End Sub

    Private Sub SelectProfile(ByVal strName As String)
        K.Run(Sub()
                  Dim combo As ToolStripComboBox = K.Form.tsMain.Items("tscomboProfile")
                  ' Clearing the selection first makes the next assignment a real change even when
                  ' Test is already selected, so the combo's selection change fires and the
                  ' profile is applied again.
                  combo.SelectedIndex = -1
                  combo.SelectedItem = strName
              End Sub)
    End Sub

    ''' <summary>
    ''' A click on a toolbar item, as the toolbar reports it.
    ''' </summary>
    Private Sub ClickTool(ByVal strName As String)
        ' The item is looked up on the form's thread through K.Run. It is wrapped in the event
        ' args the toolbar would pass, and the form's own handler is called by name.
        K.CallForm("tsMain_ItemClicked", K.Form.tsMain, New ToolStripItemClickedEventArgs(K.Run(Function() K.Form.tsMain.Items(strName))))
    End Sub

    Private Sub PressKey(ByVal key As Keys)
        ' Modifiers travel inside the Keys value, as in Keys.F3 Or Keys.Alt, so one argument
        ' covers plain, Alt and Control presses.
        K.CallForm("frmMorseKeyer_KeyDown", K.Form, New KeyEventArgs(key))
    End Sub

    Private Sub ClickButton(ByVal strName As String, ByVal button As MouseButtons)
        ' The button is found by its control name in pnlMain. The shared MouseUp handler then gets
        ' that button as sender, the chosen mouse button, one click and a zero position.
        Dim btn As Button = K.Run(Function() K.Form.pnlMain.Controls(strName))
        K.CallForm("btnMessage_MouseUp", btn, New MouseEventArgs(button, 1, 0, 0, 0))
    End Sub

    Private Function OpenDialog(Of T As Form)(ByVal strTool As String) As T
        ' The click is queued with BeginInvoke, so this call returns without waiting for the
        ' handler while the dialog is open. The dialog is then found by polling.
        K.Run(Sub() K.Form.BeginInvoke(Sub() ClickTool(strTool)))
        Dim dlg As T = Nothing
        K.WaitFor(Function()
                      dlg = K.Run(Function() Application.OpenForms.OfType(Of T).FirstOrDefault)
                      ' A dialog that is listed but not yet shown does not count. Once it is
                      ' visible it is returned; the type name labels the wait if it fails.
                      Return dlg IsNot Nothing AndAlso CBool(K.Run(Function() dlg.Visible))
                  End Function, 10, GetType(T).Name)
        Return dlg
    End Function

    <Fact>
    Public Sub Job12_ProfilesAreAddedChangedAndDeletedInTheirDialog()
        Dim dlg As dlgEditProfiles = OpenDialog(Of dlgEditProfiles)("tsbtnEditProfiles")
        K.Run(Sub()
                  ' Both profiles are built the same way so that one can be deleted afterwards. F1
                  ' gets "CQ" / "CQ SPRINT", then SelectedIndex 1 moves the edit to the second
                  ' button, which gets "TU" / "TU \SK".
                  For Each strName As String In {"Gone", "Sprint"}
                      dlg.btnNew.PerformClick()
                      dlg.txtProfileName.Text = strName
                      dlg.nudSpeed.Value = 33
                      dlg.txtButton.Text = "CQ"
                      dlg.rtbMessage.Text = "CQ SPRINT"
                      dlg.lstButtons.SelectedIndex = 1
                      dlg.txtButton.Text = "TU"
                      dlg.rtbMessage.Text = "TU \SK"
                      dlg.btnSave.PerformClick()
                  Next strName
                  dlg.lstProfiles.SelectedItem = "Gone"
                  dlg.btnDelete.PerformClick()
              End Sub)
        ' A chosen profile shows its own F1.
        For Each pair As String() In {New String() {"Default", "{MYCALL}"}, New String() {"Sprint", "CQ SPRINT"}}
            Assert.Equal(pair(1), K.Run(Function()
                                            ' Choosing a profile in the list loads its first
                                            ' button into rtbMessage. Default gives "{MYCALL}" and
                                            ' Sprint gives what was saved above.
                                            dlg.lstProfiles.SelectedItem = pair(0)
                                            Return dlg.rtbMessage.Text
                                        End Function))
        Next pair
        ' A profile with no name is refused.
        Dim refused As Object() = K.Run(Function()
                                            ' btnNew leaves an unnamed profile in the editor.
                                            ' SaveEditedProfile must then return False and put a
                                            ' message mentioning "name" into strError.
                                            dlg.btnNew.PerformClick()
                                            Dim strError As String = ""
                                            Return New Object() {dlg.SaveEditedProfile(strError), strError}
                                        End Function)
        Assert.False(refused(0))
        Assert.Contains("name", refused(1))
        K.Run(Sub() dlg.btnClose.PerformClick())
        ' The main toolbar combo must come to read exactly "Default,Sprint,Test": Sprint added,
        ' Gone not there, Test untouched.
        K.WaitFor(Function() String.Join(",", CType(K.Run(Function() CType(K.Form.tsMain.Items("tscomboProfile"), ToolStripComboBox).Items.Cast(Of Object).ToArray), Object())) = "Default,Sprint,Test", 10, "profile list")
        Dim n As Integer = K.Lines.Length
        SelectProfile("Sprint")
        ' Applying Sprint sends its speed of 33 to the keyer and relabels F1 and F2 with the
        ' labels saved in the dialog.
        K.WaitForLines(n, "SetSpeed 33")
        Assert.Equal("CQ", K.Run(Function() K.Form.btnMessage01.Text))
        Assert.Equal("TU", K.Run(Function() K.Form.btnMessage02.Text))
        PressKey(Keys.F2)
        ' The message goes out with a space around it. The backslash prosign is not sent as text;
        ' it becomes a MergeLetters command for SK.
        K.WaitForLines(n, "text:  TU ", "MergeLetters SK")
    End Sub

    <Fact>
    Public Sub Job13_OptionsAreStoredAndTheKeyerReinitialised()
        ' MyCall is a module-wide value that other tests expect to be X0XYZ (Job5 "DE X0XYZ", Job9
        ' label). The Finally puts it back even when an assert fails.
        Try
            ' Options stands on the toolbar, clear of the other items.
            K.WaitFor(Function() K.Run(Function()
                                           Dim opt As ToolStripItem = K.Form.tsMain.Items("tsbtnOptions")
                                           Return K.Form.tsMain.ClientRectangle.Contains(opt.Bounds) AndAlso Not K.Form.tsMain.Items.Cast(Of ToolStripItem).Any(Function(i) i IsNot opt AndAlso i.Bounds.IntersectsWith(opt.Bounds))
                                       End Function), 5, "Options on the toolbar")
            Dim dlg As dlgOptions = OpenDialog(Of dlgOptions)("tsbtnOptions")
            Dim n As Integer = K.Lines.Length
            K.Run(Sub()
                      dlg.txtMyCall.Text = "K1ABC"
                      dlg.chkRepeatOn.Checked = True
                      dlg.nudRepeatDelay.Value = 2
                      ' The baud is chosen as the Integer 4800, the same value read back from
                      ' InputPortInfo.Baud below.
                      dlg.cboInputBaud.SelectedItem = 4800
                      dlg.Location = New Point(120, 90)
                      dlg.btnOK.PerformClick()
                  End Sub)
            ' OK reopens the keyer link: host mode is closed, then opened, defaults loaded and WK1
            ' mode set. The trailing star lets LoadDefaults carry any values.
            K.WaitForLines(n, "HostClose", "HostOpen", "LoadDefaults*", "SetWK1")
            ' Reloading the setup file from disk shows that the values were written, not just held
            ' in memory. WinKeyerPort must still be COM3 because it was not changed.
            Assert.True(LoadXMLdata(SetupFileName, dsSetup, Nothing))
            Assert.Equal("K1ABC", MyCall)
            Assert.Equal(2, RepeatDelay)
            Assert.Equal(4800, InputPortInfo.Baud)
            Assert.Equal("COM3", WinKeyerPort)
            ' The dialog reopens where it was closed. A bad port name is refused, and Cancel changes nothing.
            dlg = OpenDialog(Of dlgOptions)("tsbtnOptions")
            Assert.Equal(New Point(120, 90), K.Run(Function() dlg.Location))
            Dim valid As Boolean = K.Run(Function()
                                             ' An LPT name must fail PortsAreValid. Cancel then
                                             ' drops the edited call, so MyCall stays K1ABC.
                                             dlg.cboWinKeyerPort.Text = "LPT1"
                                             dlg.txtMyCall.Text = "W1XYZ"
                                             Dim ok As Boolean = dlg.PortsAreValid()
                                             dlg.btnCancel.PerformClick()
                                             Return ok
                                         End Function)
            Assert.False(valid)
            Assert.Equal("K1ABC", MyCall)
        Finally
            MyCall = "X0XYZ"
        End Try
    End Sub

    <Fact>
    Public Sub Job3_KeyerLinkIsInHostModeAndPolled()
        ' Index 0 searches the log from the start, so this checks the start-up sequence: host
        ' open, defaults, WK1 mode, a pot speed request and a status request.
        K.WaitForLines(0, "HostOpen", "LoadDefaults 0 60 7 50 0 0 5 30 0 0 5 50 50 15 0", "SetWK1", "GetSpeedPot", "RequestWinkeyerStatus")
        Assert.True(K.GetProperty("HostMode"))
        ' An unknown pot speed is asked for again. The stand-in's pot stands at half of its 30 wpm
        ' range above the 5 wpm minimum.
        K.Run(Sub() K.SetField("SpeedPotSpeed", 0))
        K.WaitFor(Function() K.Run(Function() K.Form.tsMain.Items("tsbtnSpeedPot").Text) = "Speed Pot = 20", 5)
        Dim n As Integer = K.Lines.Length
        ' Each toolbar click toggles host mode: the first click closes it and the second opens it
        ' again.
        ClickTool("tsbtnWinKeyer")
        K.WaitForLines(n, "HostClose")
        Assert.False(K.GetProperty("HostMode"))
        ClickTool("tsbtnWinKeyer")
        K.WaitForLines(n, "HostClose", "HostOpen")
        Assert.True(K.GetProperty("HostMode"))
        ' With the port closed no revision code comes: host mode is given up and stays off.
        K.Run(Sub() K.Form.comWinKeyer.Close())
        ' This click turns host mode off. The next one tries to turn it on, which does not return
        ' until it gives up, so it is queued with BeginInvoke and its completion is awaited.
        ClickTool("tsbtnWinKeyer")
        Dim toggle As IAsyncResult = K.Run(Function() K.Form.BeginInvoke(Sub() ClickTool("tsbtnWinKeyer")))
        K.WaitFor(Function() toggle.IsCompleted, 10, "host mode given up")
        Assert.False(K.GetProperty("HostMode"))
        K.Run(Sub() K.Form.comWinKeyer.Open())
        ' With the port open again the revision code arrives, so a direct click leaves host mode
        ' on when it returns.
        ClickTool("tsbtnWinKeyer")
        Assert.True(K.GetProperty("HostMode"))
    End Sub

    <Fact>
    Public Sub Job3_ReceivedBytesAreToldApart()
        ' A status byte (busy), a speed pot byte (10 above the minimum) and a data byte, in one read.
        Dim result() As Object = K.Run(Function()
                                           ' All three bytes come in one call, so the handler must
                                           ' sort each byte by its kind rather than by its
                                           ' position in the read.
                                           K.CallForm("ProcessReceivedData", New Byte() {&HC4, &H8A, &H17})
                                           Dim data() As Byte = K.Field("RcvdData")
                                           ' The data byte is the last one appended to RcvdData.
                                           ' The status byte is kept in WinkeyerStatus, and its
                                           ' busy bit (&H4, as KeyerIsBusy tests) turns the CW
                                           ' button yellow.
                                           Return New Object() {K.GetProperty("WinkeyerStatus"), K.Field("SpeedPotSpeed"), data(data.Length - 1), K.Form.tsMain.Items("tsbtnCW").BackColor}
                                       End Function)
        Assert.Equal(CByte(&HC4), result(0))
        ' The pot byte stands 10 above the 5 wpm minimum, so the stored pot speed is 5 + 10 = 15.
        Assert.Equal(15, result(1))
        Assert.Equal(CByte(&H17), result(2))
        Assert.Equal(Color.Yellow, result(3))
        ' A paddle break-in status stops what is being sent.
        Dim n As Integer = K.Lines.Length
        K.CallForm("ProcessReceivedData", New Byte() {&HC2})
        K.WaitForLines(n, "ClearBuffer")
        ' Resetting the pot speed to unknown makes the form ask the keyer again, so later tests do
        ' not see the 15 set here.
        K.Run(Sub() K.SetField("SpeedPotSpeed", 0))
    End Sub

    <Fact>
    Public Sub Job4_TypedTextIsSentWithItsProsign()
        Dim n As Integer = K.Lines.Length
        K.Run(Sub() K.Form.rtbBuffer.Text = "CQ CQ \AR")
        ' Enter sends the whole buffer: "CQ CQ " as text and "\AR" as a MergeLetters command. The
        ' buffer is then emptied.
        K.CallForm("rtbBuffer_KeyDown", K.Form.rtbBuffer, New KeyEventArgs(Keys.Enter))
        K.WaitForLines(n, "text: CQ CQ ", "MergeLetters AR")
        Assert.Equal("", K.Run(Function() K.Form.rtbBuffer.Text))
        ' With "Immediate" on, a character goes without Enter.
        ClickTool("tsbtnImmediate")
        Try
            n = K.Lines.Length
            K.Run(Sub() K.Form.rtbBuffer.Text = "T")
            K.WaitFor(Function() K.Lines.Skip(n).Any(Function(l) l.StartsWith("text:") And l.Contains("T")), 10, "text: T")
        Finally
            ClickTool("tsbtnImmediate")
        End Try
    End Sub

    <Fact>
    Public Sub Job5_StoredMessageIsSentWithItsMacrosExpanded()
        Dim n As Integer = K.Lines.Length
        PressKey(Keys.F1)
        ' These expected lines show how F1 of the Test profile expands. The call and MYCALL come
        ' first, then a buffered change to 25 wpm for the name, its cancel, and a PTT on, wait,
        ' off sequence.
        K.WaitForLines(n, "text:  DL1ABC DE X0XYZ ", "BufferedSpeedChange 25", "text: TNX HANS", "CancelBufferedSpeedChange", "text:  ", "PTTOnOff 1", "Wait 1", "PTTOnOff 0")
        n = K.Lines.Length
        ' A left click on the second button sends F2, whose text "{CALL}" (see Job9) expands to
        ' DL1ABC.
        ClickButton("btnMessage02", MouseButtons.Left)
        K.WaitForLines(n, "text:  DL1ABC")
        ' A message key pressed while typed text is being sent goes after that text.
        K.WaitFor(Function() CShort(K.GetProperty("CurrentMessage")) = -1, 5, "message ended")
        n = K.Lines.Length
        K.Run(Sub()
                  K.Form.rtbBuffer.Text = "CQ CQ \AR"
                  ' Both calls are queued on the form's thread in this order. The F3 message " E"
                  ' must therefore follow the typed text and its prosign in the log.
                  K.Form.BeginInvoke(Sub() K.CallForm("rtbBuffer_KeyDown", K.Form.rtbBuffer, New KeyEventArgs(Keys.Enter)))
                  K.Form.BeginInvoke(Sub() PressKey(Keys.F3))
              End Sub)
        K.WaitForLines(n, "text: CQ CQ ", "MergeLetters AR", "text:  E")
        ' A decrease below 5 wpm sends 5 wpm, and a brace with no closing brace after it is text.
        n = K.Lines.Length
        K.Run(Sub()
                  ' Test sends at 60 wpm (Job9). 60 - 70 = -10 is below the floor, so the keyer
                  ' gets 5 wpm, and SPEEDOFF cancels it after the E.
                  CurrentProfile.Messages(5).Message = "{SPEED-70}E{SPEEDOFF}"
                  ' An unmatched closing brace and a brace never closed must both pass through as
                  ' plain text, not as macros.
                  CurrentProfile.Messages(6).Message = "R} {"
                  K.Form.BeginInvoke(Sub() K.CallForm("SendMessage", 5S))
                  K.Form.BeginInvoke(Sub() K.CallForm("SendMessage", 6S))
              End Sub)
        K.WaitForLines(n, "BufferedSpeedChange 5", "text: E", "CancelBufferedSpeedChange", "text:  R} {")
    End Sub

    Private Function KeyerIsBusy() As Boolean
        ' Bit &H4 of the last status byte is the busy flag. For example &HC4 counts as busy and
        ' &HC2 does not.
        Return (CByte(K.GetProperty("WinkeyerStatus")) And &H4) <> 0
    End Function

    ''' <summary>
    ''' Presses a key while no status answer is on its way, so that an answer from before the
    ''' message, "not busy", cannot end it at once.
    ''' </summary>
    Private Sub PressKeyBetweenPolls(ByVal key As Keys)
        ' Turning the timer off stops new status requests. The 200 ms pause lets an answer already
        ' requested arrive before the key is pressed, and the timer is then turned back on.
        K.Run(Sub() K.Form.tmrMain.Enabled = False)
        Threading.Thread.Sleep(200)
        PressKey(key)
        K.Run(Sub() K.Form.tmrMain.Enabled = True)
    End Sub

    ''' <summary>
    ''' Stops a repeat and checks that nothing more of it is keyed: once the repeat has ended, a
    ''' typed Z is the next text the stand-in keys after the stop's ClearBuffer.
    ''' </summary>
    Private Sub StopRepeat(ByVal repeat As IAsyncResult, ByVal stopper As Action)
        ' Taken before the stop so that the stop's ClearBuffer and the typed Z are both in the
        ' lines examined.
        Dim n As Integer = K.Lines.Length
        stopper()
        ' The repeat was started with BeginInvoke, so its completion means the repeat loop has
        ' returned. RepeatMsgNr -1 then shows no repeat is pending.
        K.WaitFor(Function() repeat.IsCompleted, 10, "repeat ended")
        Assert.Equal(-1S, K.Field("RepeatMsgNr"))
        K.Run(Sub() K.Form.rtbBuffer.Text = "Z")
        K.CallForm("rtbBuffer_KeyDown", K.Form.rtbBuffer, New KeyEventArgs(Keys.Enter))
        K.WaitFor(Function() K.Lines.Skip(n).Any(Function(l) l.StartsWith("text:") And l.EndsWith("Z")), 20, "text: Z")
        ' Between the stop's ClearBuffer and the typed Z no other text may appear. Typed text has
        ' no leading space, unlike messages, so "text: Z" is told apart from a repeated message.
        Assert.Equal("text: Z", K.Lines.Skip(n).SkipWhile(Function(l) l <> "ClearBuffer").First(Function(l) l.StartsWith("text:")))
    End Sub

    <Fact>
    Public Sub Job6_MessageIsRepeatedUntilStopped()
        ' RepeatDelay is module-wide; 1 keeps the pause between repeats short.
        RepeatDelay = 1
        Dim n As Integer = K.Lines.Length
        ' Alt+F3 starts a repeat whose handler does not return until it is stopped, so it is
        ' queued and kept as an IAsyncResult.
        Dim repeat As IAsyncResult = K.Run(Function() K.Form.BeginInvoke(Sub() K.CallForm("frmMorseKeyer_KeyDown", K.Form, New KeyEventArgs(Keys.F3 Or Keys.Alt))))
        ' Between the two sends, a status request shows that the repeat waits for the keyer before
        ' sending again.
        K.WaitForLines(n, "text:  E", "RequestWinkeyerStatus", "text:  E")
        ' Message numbers are zero-based: F3 is 2 and the fourth button is 3.
        Assert.Equal(2S, K.Field("RepeatMsgNr"))
        StopRepeat(repeat, Sub() PressKey(Keys.Escape))
        ' Right click repeats too, while Repeat is on. A second right click while the repeat waits
        ' for the keyer to finish the long message stops it.
        K.WaitFor(Function() Not KeyerIsBusy(), 5, "idle")
        repeat = K.Run(Function() K.Form.BeginInvoke(Sub() ClickButton("btnMessage04", MouseButtons.Right)))
        K.WaitFor(AddressOf KeyerIsBusy, 5, "busy")
        Assert.Equal(3S, K.Field("RepeatMsgNr"))
        ' The 1.5 s pause lets the long message get under way, so the second right click arrives
        ' while the repeat is waiting.
        Threading.Thread.Sleep(1500)
        StopRepeat(repeat, Sub() ClickButton("btnMessage04", MouseButtons.Right))
    End Sub

    <Fact>
    Public Sub Job7_SendingIsStoppedByAbortAndByItsOwnKey()
        ' Four ways of stopping: the same F key again, a left click on its own button (the fourth,
        ' like F4), the Abort button and Escape.
        For Each stopper As Action In {Sub() PressKey(Keys.F4), Sub() ClickButton("btnMessage04", MouseButtons.Left), Sub() K.Run(Sub() K.Form.btnAbort.PerformClick()), Sub() PressKey(Keys.Escape)}
            Dim n As Integer = K.Lines.Length
            ' Pressing between polls keeps an old "not busy" answer from ending the message before
            ' it is under way.
            PressKeyBetweenPolls(Keys.F4)
            K.WaitFor(AddressOf KeyerIsBusy, 5, "busy")
            Assert.Equal(3S, K.GetProperty("CurrentMessage"))
            Threading.Thread.Sleep(1000)
            stopper()
            ' F4's message begins with P after its leading space. The star matches the rest, and
            ' ClearBuffer must follow once stopped.
            K.WaitForLines(n, "text:  P*", "ClearBuffer")
            Assert.Equal(-1S, K.GetProperty("CurrentMessage"))
            Assert.True(K.Lines.Skip(n).First(Function(l) l.StartsWith("text:  P")).Length < 40)
        Next stopper
    End Sub

    <Fact>
    Public Sub Job8_QuickEditRelabelsTheButtonAndKeepsTheChange()
        ' Ctrl+F5 opens the quick edit dialog for the fifth button. It is queued because the
        ' handler does not return while the dialog is open.
        K.Run(Sub() K.Form.BeginInvoke(Sub() PressKey(Keys.F5 Or Keys.Control)))
        Dim dlg As dlgEditMessage = Nothing
        K.WaitFor(Function()
                      dlg = K.Run(Function() Application.OpenForms.OfType(Of dlgEditMessage).FirstOrDefault)
                      Return dlg IsNot Nothing AndAlso CBool(K.Run(Function() dlg.Visible))
                  End Function, 10, "dlgEditMessage")
        ' Dragged by a label, it follows the cursor: the press comes from the label, and the move,
        ' with the mouse captured, from the dialog.
        Dim moved As Size = K.Run(Function()
                                      Dim start As Point = dlg.Location
                                      ' Control's protected On... methods are called by
                                      ' reflection, so the events take the form's own path without
                                      ' moving the real cursor.
                                      Dim raise = Sub(ctrl As Control, strEvent As String, pt As Point) GetType(Control).GetMethod(strEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(ctrl, {New MouseEventArgs(MouseButtons.Left, 1, pt.X, pt.Y, 0)})
                                      raise(dlg.lblMessage, "OnMouseDown", New Point(5, 5))
                                      ' The move point is (25,15) in label coordinates, converted
                                      ' to the dialog's client coordinates, because with the mouse
                                      ' captured the move comes from the dialog.
                                      raise(dlg, "OnMouseMove", dlg.PointToClient(dlg.lblMessage.PointToScreen(New Point(25, 15))))
                                      raise(dlg, "OnMouseUp", Point.Empty)
                                      Return New Size(dlg.Location.X - start.X, dlg.Location.Y - start.Y)
                                  End Function)
        ' The press was at (5,5) and the move at (25,15) in the same label, so the dialog must
        ' shift by (25-5, 15-5) = (20,10).
        Assert.Equal(New Size(20, 10), moved)
        K.Run(Sub()
                  dlg.MessageLabel = "QRZ"
                  dlg.MessageText = "QRZ DE {MYCALL}"
                  dlg.btnSave.PerformClick()
              End Sub)
        K.WaitFor(Function() K.Run(Function() K.Form.btnMessage05.Text) = "QRZ", 10)
        Dim ds As DataSet = Nothing
        Assert.True(LoadXMLdata(strProfilesFile, ds, Nothing))
        ' Zero-based ButtonNr 4 is the fifth button. Exactly one row for Test with the new text
        ' shows the edit was saved to the profiles file and not duplicated.
        Assert.Single(ds.Tables("Buttons").Select("ProfileName = 'Test' AND ButtonNr = 4 AND Message = 'QRZ DE {MYCALL}'"))
    End Sub

    <Fact>
    Public Sub Job9_ChosenProfileRelabelsTheButtonsAndSetsItsSpeed()
        SelectProfile("Default")
        ' Default's F1 "{MYCALL}" is shown expanded on the button, and Default has no label for
        ' the second button.
        Assert.Equal("X0XYZ", K.Run(Function() K.Form.btnMessage01.Text))
        Assert.Equal("", K.Run(Function() K.Form.btnMessage02.Text))
        Dim n As Integer = K.Lines.Length
        SelectProfile("Test")
        K.WaitForLines(n, "SetSpeed 60")
        Assert.Equal("DL1ABC", K.Run(Function() K.Form.btnMessage02.Text))
        ' The button shows the expanded call while its tooltip keeps the raw macro text.
        Assert.Equal("{CALL}", K.Run(Function() K.Form.ToolTip1.GetToolTip(K.Form.btnMessage02)))
        Assert.Equal("Test", ActiveProfile)
    End Sub

    <Fact>
    Public Sub Job10_SpeedIsSetByTheSpinnerOrByThePot()
        Dim spinner As ToolStripNumericUpDown = K.Run(Function() K.Form.tsMain.Items("tsudCWspeed"))
        Dim n As Integer = K.Lines.Length
        ' Changing the spinner sends the speed at once and stores it in CWspeed.
        K.Run(Sub() spinner.Value = 45)
        K.WaitForLines(n, "SetSpeed 45")
        Assert.Equal(45, CWspeed)
        ClickTool("tsbtnSpeedPot")
        ' Switching to the pot sends SetSpeed 0, and the title then shows the pot's 20 wpm.
        ' Switching back resends the spinner's 45.
        K.WaitForLines(n, "SetSpeed 45", "SetSpeed 0")
        Assert.True(UseSpeedPot)
        K.WaitFor(Function() CStr(K.Run(Function() K.Form.Text)).EndsWith("CW Speed = 20 wpm"), 5)
        ClickTool("tsbtnCWspeed")
        K.WaitForLines(n, "SetSpeed 0", "SetSpeed 45")
        Assert.False(UseSpeedPot)
        ' 60 is the Test profile's speed, restored for the later tests.
        K.Run(Sub() spinner.Value = 60)
    End Sub

    <Fact>
    Public Sub Job11_CallsignAndNameAreUpperCaseAndCleared()
        Dim e As New KeyPressEventArgs("k"c)
        ' The handler changes KeyChar in the event args in place, so the typed "k" is entered as
        ' "K".
        K.CallForm("txt_KeyPress", K.Form.txtCall, e)
        Assert.Equal("K"c, e.KeyChar)
        K.CallForm("Clear_Click", K.Form.lblClear, EventArgs.Empty)
        Assert.Equal("", K.Run(Function() K.Form.txtCall.Text & K.Form.txtName.Text))
        ' The second button's label shows the expanded {CALL}, so clearing the call leaves it
        ' empty.
        Assert.Equal("", K.Run(Function() K.Form.btnMessage02.Text))
    End Sub

    <Fact>
    Public Sub Job14_InputPortTextGoesToTheKeyerAndItsAnswersComeBack()
        Dim n As Integer = K.Lines.Length
        ' Bytes written to COM4.peer in the fixture folder reach the form's input port, and what
        ' the form writes to that port can be read back from it.
        Using peer As New IO.FileStream(IO.Path.Combine(K.Folder, "COM4.peer"), IO.FileMode.Open, IO.FileAccess.ReadWrite)
            peer.Write(New Byte() {Asc("N"), Asc("R")}, 0, 2)
            peer.Flush()
            ' Text from the input port first clears the keyer's buffer and is then sent as text.
            K.WaitForLines(n, "ClearBuffer", "text: NR")
            ' The keyer's status answers are echoed to the input port.
            Dim echo As Threading.Tasks.Task(Of Integer) = Threading.Tasks.Task.Run(Function()
                                                                                       Dim b As Integer
                                                                                       Do
                                                                                           b = peer.ReadByte()
                                                                                       Loop Until b < 0 OrElse (b And &HC0) = &HC0
                                                                                       Return b
                                                                                   End Function)
            Assert.True(echo.Wait(10000), "No status byte came back.")
            ' -1 from the end of the stream falls outside &HC0 to &HFF, so a closed stream fails
            ' here too.
            Assert.InRange(echo.Result, &HC0, &HFF)
        End Using
    End Sub

    <Fact>
    Public Sub Jobs15And16_HelpAndAboutOpenAndClose()
        For Each pair As String() In {New String() {"tsbtnHelp", "frmHelp"}, New String() {"tsbtnAbout", "frmAboutWithDonations"}}
            K.Run(Sub() K.Form.BeginInvoke(Sub() ClickTool(pair(0))))
            Dim shown As Form = Nothing
            K.WaitFor(Function()
                          ' Found by form Name rather than by type. Closing it must leave only the
                          ' main window open.
                          shown = K.Run(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = pair(1)))
                          Return shown IsNot Nothing
                      End Function, 10, pair(1))
            K.Run(Sub() shown.Close())
            K.WaitFor(Function() K.Run(Function() Application.OpenForms.Count) = 1, 10)
        Next pair
    End Sub

End Class

''' <summary>
''' Closing the main form ends it for good, so this test sits in its own class and gets its own
''' fixture instance.
''' </summary>
Public Class ExitTests
    Implements IClassFixture(Of KeyerFixture)

    Private ReadOnly K As KeyerFixture

    Public Sub New(ByVal fixture As KeyerFixture)
        K = fixture
    End Sub

    <Fact>
    Public Sub Job17_ClosingEndsHostModeAndKeepsTheWindowPosition()
        K.WaitForLines(0, "HostOpen")
        ExitInProgress = True
        K.Run(Sub()
                  K.Form.Location = New Point(40, 50)
                  K.Form.Close()
              End Sub)
        ' Searched from the start of the log: the host mode opened at start must be closed on
        ' exit.
        K.WaitForLines(0, "HostOpen", "HostClose")
        Assert.True(LoadXMLdata(SetupFileName, dsSetup, Nothing))
        ' Reading the setup file back shows that the window position was saved when the window
        ' closed.
        Assert.Equal(New Point(40, 50), MainWindowPosition)
    End Sub
End Class

Public Class FirstRunFixture
    Inherits KeyerFixture

    Public Sub New()
        ' Passing True to the base fixture gives the start-up case that the first-run test below
        ' expects: a start-up dialog before the main window starts.
        MyBase.New(True)
    End Sub
End Class

Public Class FirstRunTests
    Implements IClassFixture(Of FirstRunFixture)

    Private ReadOnly K As KeyerFixture

    Public Sub New(ByVal fixture As FirstRunFixture)
        K = fixture
    End Sub

    <Fact>
    Public Sub Jobs1And2_FirstRunAsksForPortAndCallsignThenStarts()
        Dim dlg As dlgStartup = Nothing
        K.WaitFor(Function()
                      ' The window may not exist yet or have no handle, and K.Run is not used
                      ' until it does. Start-up gets up to 30 for the dialog.
                      If K.Form Is Nothing OrElse Not K.Form.IsHandleCreated Then Return False
                      dlg = K.Run(Function() Application.OpenForms.OfType(Of dlgStartup).FirstOrDefault)
                      Return dlg IsNot Nothing AndAlso CBool(K.Run(Function() dlg.Visible))
                  End Function, 30, "dlgStartup")
        K.Run(Sub()
                  dlg.cboPort.SelectedItem = "COM3"
                  dlg.txtCall.Text = "x0xyz"
                  dlg.btnOK.PerformClick()
              End Sub)
        K.WaitForLines(0, "HostOpen", "LoadDefaults*", "SetWK1", "GetSpeedPot")
        ' IsStartUp turns False once start-up is over, after which the new profiles and setup
        ' files can be checked.
        K.WaitFor(Function() Not CBool(K.Run(Function() K.Field("IsStartUp"))), 10, "start-up")
        Assert.True(IO.File.Exists(MyDataPath & "Profiles.xml"))
        Assert.Equal(New String() {"Default"}, ProfileList)
        Assert.True(LoadXMLdata(SetupFileName, dsSetup, Nothing))
        Assert.Equal("COM3", WinKeyerPort)
        Assert.Equal("X0XYZ", MyCall)
    End Sub
End Class
