Imports System.IO.Ports

Public Class frmMorseKeyerEL

	'   *** Variables available for use in this module ***

	Private IsStartUp As Boolean = True
	Private SendingBuffer As Boolean = False
	Private RepeatMsgNr As Short = NO_MESSAGE			 'Message # being sent (NO_MESSAGE = no repeat in progress)
	Private SpeedPotSpeed As Integer				 'Current CW speed (wpm) per CW speed pot
	Private RevisionCode As Byte					 'WinKeyer revision code
	Private RcvdData() As Byte						 'Data received from WinKeyer
	Private tsbtnWinKeyer As ToolStripButton			  'ToolStrip item: WinKeyer on/off status
	Private tsbtnCW As ToolStripButton				  'ToolStrip item: CW status
	Private tsbtnCWspeed As ToolStripButton			  'ToolStrip item: Set CW speed
	Private tsudCWspeed As ToolStripNumericUpDown			 'ToolStrip item: CW speed value
	Private tsbtnSpeedPot As ToolStripButton			 'ToolStrip item: Read CW speed pot
	Private tscomboProfile As ToolStripComboBox			   'ToolStrip item: Combo box for profile list
	Private tsbtnImmediate As ToolStripButton							'ToolStrip item: Send text immediately
	Private tsbtnEditProfiles As ToolStripButton						 'ToolStrip item: Edit profiles
	Private tsbtnOptions As ToolStripButton								  'ToolStrip item: Set options
	Private tsbtnHelp As ToolStripButton									   'ToolStrip item: Display help
	Private tsbtnAbout As ToolStripButton	'ToolStrip item: About dialog
	Private propCurrentMessage As Short = NO_MESSAGE
	Private propWinkeyerStatus As Byte

	'   *** Properties available for use in this module ***

	Private Property CurrentMessage() As Short
		Get
			Return propCurrentMessage
		End Get
		Set(ByVal value As Short)
			propCurrentMessage = value
			For nr As Short = 0 To NR_BUTTONS - 1
				If nr = value Then
					MessageButtonColor(nr) = Color.LightPink
				Else
					MessageButtonColor(nr) = Color.WhiteSmoke
				End If
			Next nr
		End Set
	End Property


	Private WriteOnly Property MessageButtonColor(ByVal MsgNr As Short) As Color
		Set(ByVal value As Color)
			Dim strButtonName As String = "btnMessage" & Format(MsgNr + 1, "00")
			For Each ctrl As Object In pnlMain.Controls
				If ctrl.Name = strButtonName Then
					ctrl.BackColor = value
					Exit For
				End If
			Next
		End Set
	End Property


	Private WriteOnly Property SpeedPotHasControl() As Boolean
		Set(ByVal value As Boolean)
			UseSpeedPot = value
			Dim byteData() As Byte = {WinKeyer_SetSpeed(0), 0}
			If value Then
				tsbtnCWspeed.BackColor = Color.LightPink
				tsudCWspeed.BackColor = Color.LightPink
				tsbtnSpeedPot.BackColor = Color.PaleGreen
				byteData(1) = 0
			Else
				tsbtnCWspeed.BackColor = Color.PaleGreen
				tsudCWspeed.BackColor = Color.PaleGreen
				tsbtnSpeedPot.BackColor = Color.LightPink
				byteData(1) = tsudCWspeed.Value
			End If
			SendData(byteData)
		End Set
	End Property


	Private ReadOnly Property TitleText() As String
		Get
			Return MyName & " by FENVEVIK (v" & MyVersion & ")"
		End Get
	End Property


	Private Property HostMode() As Boolean
		Get
			Return tsbtnWinKeyer.BackColor = Color.PaleGreen
		End Get
		Set(ByVal value As Boolean)
			If value Then
				ReDim RcvdData(-1)
				SendData(WinKeyer_HostOpen)
				Dim sw As Stopwatch = Stopwatch.StartNew
				Do While RcvdData.Length = 0 And sw.Elapsed.TotalSeconds < 2				'Wait for WinKeyer revision code
					Application.DoEvents()
				Loop
				If RcvdData.Length = 0 Then Exit Property				'No answer (port closed or keyer silent): host mode stays off
				RevisionCode = RcvdData(0)
				ReDim RcvdData(-1)
				tsbtnWinKeyer.BackColor = Color.PaleGreen
			Else
				SendData(WinKeyer_HostClose)
				tsbtnWinKeyer.BackColor = Color.LightPink
			End If
		End Set
	End Property


	Private Property WinkeyerStatus() As Byte
		Get
			Return propWinkeyerStatus
		End Get
		Set(ByVal value As Byte)
			propWinkeyerStatus = value
			If WinkeyerIsBusy() Then
				tsbtnCW.BackColor = Color.LightPink
			Else
				tsbtnCW.BackColor = Color.WhiteSmoke
			End If
		End Set
	End Property


	'   *** Functions available for use in this module ***

	Private Function DisplayMacros(ByVal strInput As String) As String		  'Puts variable text into macro strings
		Dim strMacro As String = strInput

		strMacro = Replace(strMacro, "{CALL}", txtCall.Text)	  'Replace {CALL} with current callsign
		strMacro = Replace(strMacro, "{NAME}", txtName.Text)				 'Replace {NAME} with current name
		strMacro = Replace(strMacro, "{MYCALL}", MyCall)	  'Replace {MYCALL} with personalized callsign from Options dialog

		Return strMacro
	End Function


	Private Function EnteringProsign() As Boolean
		Dim SlashPos As Integer
		Dim StringLen As Integer

		SlashPos = InStrRev(rtbBuffer.Text, "\")
		StringLen = rtbBuffer.Text.Length

		If SlashPos > 0 AndAlso SlashPos > StringLen - 2 Then
			Return True
		Else
			Return False
		End If
	End Function


	Private Function ExpandMacro(ByVal strMacro As String) As Byte()
		Dim byteData() As Byte = {}

		If strMacro = "{CALL}" Then					  'Replace {CALL} with current callsign from txtCall
			byteData = System.Text.Encoding.ASCII.GetBytes(txtCall.Text)

		ElseIf strMacro = "{NAME}" Then					  'Replace {NAME} with current name from txtName	
			byteData = System.Text.Encoding.ASCII.GetBytes(txtName.Text)

		ElseIf strMacro = "{MYCALL}" Then				 'Replace {MYCALL} with personal callsign from Options dialog
			byteData = System.Text.Encoding.ASCII.GetBytes(MyCall)

		ElseIf strMacro = "{PTTOFF}" Then
			ReDim byteData(1)						'Turn WinKeyer PTT off
			byteData(0) = WinKeyer_PTTOnOff(0)
			byteData(1) = 0

		ElseIf strMacro = "{PTTON}" Then
			ReDim byteData(1)						   'Turn WinKeyer PTT on
			byteData(0) = WinKeyer_PTTOnOff(0)
			byteData(1) = 1

		ElseIf strMacro Like "{KEY#}" Or strMacro Like "{KEY##}" Then
			ReDim byteData(1)					'Key paddle #
			strMacro = Replace(strMacro, "{KEY", "")
			strMacro = Replace(strMacro, "}", "")
			byteData(0) = WinKeyer_KeyBuffered(0)
			byteData(1) = Val(strMacro)

		ElseIf strMacro Like "{WAIT#}" Or strMacro Like "{WAIT##}" Then
			ReDim byteData(1)				   'Wait (#) seconds
			strMacro = Replace(strMacro, "{WAIT", "")
			strMacro = Replace(strMacro, "}", "")
			byteData(0) = WinKeyer_Wait(0)
			byteData(1) = Val(strMacro)

		ElseIf strMacro Like "{SPEED#}" Or strMacro Like "{SPEED##}" Then
			ReDim byteData(1)		'Set speed to (#) words per minute
			strMacro = Replace(strMacro, "{SPEED", "")
			strMacro = Replace(strMacro, "}", "")
			byteData(0) = WinKeyer_BufferedSpeedChange(0)
			byteData(1) = Val(strMacro)
			If byteData(1) < 5 Then byteData(1) = 5
			If byteData(1) > 99 Then byteData(1) = 99

		ElseIf strMacro Like "{SPEED+#}" Or strMacro Like "{SPEED+##}" Then
			ReDim byteData(1)						   'Set speed to current speed + #
			strMacro = Replace(strMacro, "{SPEED+", "")
			strMacro = Replace(strMacro, "}", "")
			byteData(0) = WinKeyer_BufferedSpeedChange(0)
			If UseSpeedPot Then
				byteData(1) = SpeedPotSpeed + Val(strMacro)
			Else
				byteData(1) = CWspeed + Val(strMacro)
			End If
			If byteData(1) > 99 Then byteData(1) = 99

		ElseIf strMacro Like "{SPEED-#}" Or strMacro Like "{SPEED-##}" Then
			ReDim byteData(1)						  'Set speed to current speed - #
			strMacro = Replace(strMacro, "{SPEED-", "")
			strMacro = Replace(strMacro, "}", "")
			byteData(0) = WinKeyer_BufferedSpeedChange(0)
			If UseSpeedPot Then
				byteData(1) = Math.Max(SpeedPotSpeed - Val(strMacro), 5)
			Else
				byteData(1) = Math.Max(CWspeed - Val(strMacro), 5)
			End If

		ElseIf strMacro = "{SPEEDOFF}" Then
			byteData = WinKeyer_CancelBufferedSpeedChange				 'Return speed to default (or pot)

		End If

		Return byteData
	End Function


	Private Function IsStatusChangeByte(ByVal b As Byte) As Boolean	 'Determine whether byte is status change
		Return ((b And &HC0) = &HC0)
	End Function


	Private Function IsSpeedPotChangeByte(ByVal b As Byte) As Boolean	'Determine whether byte is speed pot value change
		Return ((b And &HC0) = &H80)
	End Function


	Private Function OpenCOMport(ByRef comPort As Object, ByVal PortName As String, Optional ByVal PortInfo As strucCOMportInfo = Nothing, Optional ByRef ErrMsg As String = "") As Boolean
		'DESCRIPTION:	 Opens specified serial port
		'PARAMETERS:  comPort -- SerialPort object representing serial port to open
		'			  PortName -- Serial port to open
		'			 PortInfo (Optional) -- Serial port configuration data (uses defaults if not supplied)
		'			 ErrMsg (Optional) -- Error message if function fails (as passed by reference)
		'RETURNS:	 TRUE if function succeeds (FALSE otherwise)

		Try
			If comPort.IsOpen Then comPort.Close()

			If IsNothing(PortInfo) Then				 'If no port info supplied, use default values
				PortInfo = New strucCOMportInfo
				PortInfo.Baud = 1200
				PortInfo.Parity = Parity.None
				PortInfo.DataBits = 8
				PortInfo.StopBits = StopBits.Two
			End If

			comPort.PortName = PortName						 'Set appropriate COM port
			comPort.BaudRate = PortInfo.Baud
			comPort.Parity = PortInfo.Parity
			comPort.DataBits = PortInfo.DataBits
			comPort.StopBits = PortInfo.StopBits

			comPort.Open()										'Open COM port

			comPort.DtrEnable = False							  'These half-hearted attempts to keep PTT from being keyed
			comPort.RtsEnable = False

			Return comPort.IsOpen

		Catch Excep As Exception
			ErrMsg = "FUNCTION:  OpenCOMport -- " & Excep.Message
			Return False

		End Try
	End Function


	Private Overloads Function SendData(ByVal byteData() As Byte, Optional ByRef ErrMsg As String = "") As Boolean
		'DESCRIPTION:	 Sends data to WinKeyer
		'PARAMETERS:  byteData() -- WinKeyer command and any associated parameters
		'			 ErrMsg (Optional) -- Error message if function returns FALSE (as passed by reference)
		'RETURNS:	 TRUE if send is successful, FALSE otherwise

		Try
			If comWinKeyer.IsOpen Then					'If WinKeyer is open, send command buffer
				comWinKeyer.Write(byteData, 0, byteData.Length)
			End If
			Return True

		Catch Excep As Exception
			ErrMsg = "FUNCTION:  SendData (Byte Array) -- " & Excep.Message
			Return False

		End Try
	End Function


	Private Function WinkeyerIsBusy() As Boolean
		Return ((WinkeyerStatus And &H6) <> 0)
	End Function


	Private Function WinkeyerPaddleBreakIn() As Boolean
		Return ((WinkeyerStatus And &H2) <> 0)
	End Function


	Private Sub DisplayProfile(ByVal Profile As strucProfile)			   'Set toolstrip profile box and buttons per active profile
		Dim msgLabel As String, ToolTip As String
		Dim Speed As Integer

		Try
			If UseSpeedPot Then Speed = SpeedPotSpeed Else Speed = CWspeed

			Text = TitleText & " -- " & CurrentProfile.Name			 'Set form title
			tscomboProfile.Text = Profile.Name					'Display current profile name

			Dim nr As Short
			For nr = 0 To NR_BUTTONS - 1
				If IsNothing(Profile.Messages(nr).ButtonLabel) Then
					msgLabel = ""
					ToolTip = "This message is not used in this profile."
				ElseIf Profile.Messages(nr).ButtonLabel.Length = 0 Then
					msgLabel = ""
					ToolTip = "This message is not used in this profile."
				Else
					msgLabel = DisplayMacros(Profile.Messages(nr).ButtonLabel)
					ToolTip = Profile.Messages(nr).Message
				End If
				Select Case nr
					Case 0
						btnMessage01.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage01, ToolTip)
					Case 1
						btnMessage02.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage02, ToolTip)
					Case 2
						btnMessage03.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage03, ToolTip)
					Case 3
						btnMessage04.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage04, ToolTip)
					Case 4
						btnMessage05.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage05, ToolTip)
					Case 5
						btnMessage06.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage06, ToolTip)
					Case 6
						btnMessage07.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage07, ToolTip)
					Case 7
						btnMessage08.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage08, ToolTip)
					Case 8
						btnMessage09.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage09, ToolTip)
					Case 9
						btnMessage10.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage10, ToolTip)
					Case 10
						btnMessage11.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage11, ToolTip)
					Case 11
						btnMessage12.Text = msgLabel
						ToolTip1.SetToolTip(btnMessage12, ToolTip)
				End Select
			Next nr

		Catch Excep As Exception
			MsgBox(Excep.TargetSite.ToString + ":  " + Excep.Message, MsgBoxStyle.Critical, "UNEXPECTED ERROR!")
			End

		End Try
	End Sub


	Private Sub DisplaySendImmediately()				   'Display send button status on buffer label
		If SendImmediately Then
			lblInput.Text = "Text to Send -- Each character is sent when typed."
			tsbtnImmediate.BackColor = Color.PaleGreen
			tsbtnImmediate.ToolTipText = "'Send Immediately' is on."
		Else
			lblInput.Text = "Text to Send -- Press 'Enter' to send text."
			tsbtnImmediate.BackColor = Color.LightPink
			tsbtnImmediate.ToolTipText = "'Send Immediately' is off."
		End If
	End Sub


	Private Sub InitializeWinKeyer()
		HostMode = True					'Turn on host mode

		TimeDelay(0.5, True)			   'Allow some time for the WinKeyer to switch to Host mode
		Dim byteBuffer(15) As Byte
		byteBuffer(0) = WinKeyer_LoadDefaults(0)			 'Load defaults
		byteBuffer(1) = b00000000							 'Mode register
		If UseSpeedPot Then byteBuffer(2) = 0 Else byteBuffer(2) = CWspeed				 'If using speed pot, set speed setting to 00 (wpm); if not, set to CWspeed value
		byteBuffer(3) = b00000111							'Sidetone: off, 700 hz
		byteBuffer(4) = 50                                  'Weight
		byteBuffer(5) = 0									 'Lead-in time (not used)
		byteBuffer(6) = 0									 'Tail-in time (not used)
		byteBuffer(7) = SpeedPotMinimum						'Minimum CW speed (wpm)
		byteBuffer(8) = SpeedPotRange						'Range of CW speed adjustment value
		byteBuffer(9) = 0									 'Options register (not used)
		byteBuffer(10) = 0									 'Paddle setpoint (not used)
		byteBuffer(11) = SpeedPotMinimum					  'Default CW speed (wpm) = minimum speed pot value
		byteBuffer(12) = 50									 'Dit/Dah ratio value
		byteBuffer(13) = 50									 'PTT Lead-in time (not used)
		byteBuffer(14) = 15									 'PTT Tail-in time (where roger pulses are not sent)
		byteBuffer(15) = 0									 'Speed pot potentiometer mode (f not changing speed)
		SendData(byteBuffer)

		TimeDelay(0.5, True)						  'Allow time for WinKeyer to reset
		SendData(WinKeyer_SetWK1)			 'Set WinKeyer to WK1 mode

		TimeDelay(0.5, True)					  'Allow time for WinKeyer to set WK1 mode
		SendData(WinKeyer_GetSpeedPot)		   'Request speed pot value

		TimeDelay(0.5, True)			   'Allow time for speed pot response
		Dim byteData(0) As Byte
		byteData(0) = 32
		SendData(byteData)						   'Send a space; causes pending received data to be returned
	End Sub


	Private Sub ProcessReceivedData(ByRef BytesRcvd() As Byte)
		'DESCRIPTION:		Process data sent by WinKeyer
		'PARAMETERS:	bytesRcvd() -- Bytes received from WinKeyer
		'RETURNS:		Nothing; results assigned to global variables

		Dim nr As Integer
		For nr = 0 To BytesRcvd.Length - 1					   'Examine each byte received
			If IsStatusChangeByte(BytesRcvd(nr)) Then		   'Is this a status change?
				UpdateStatus(BytesRcvd(nr))					   'Change winkeyer status
			ElseIf IsSpeedPotChangeByte(BytesRcvd(nr)) Then	   'Is this a speed pot value change?
				ProcessSpeedPotChange(BytesRcvd(nr))				 'Change speed pot
			Else
				ReDim Preserve RcvdData(RcvdData.Length)			  'Not a status change? Save byte
				RcvdData(RcvdData.Length - 1) = BytesRcvd(nr)
			End If
		Next nr
	End Sub


	Private Sub ProcessSpeedPotChange(ByVal SpeedPotByte As Byte)				  'Process speed pot change
		SpeedPotSpeed = (SpeedPotByte And &H3F) + SpeedPotMinimum
	End Sub


	Private Sub QuickEditMessage(ByVal MsgNr As Integer)						'Quick edit message
		dlgEditMessage.MessageLabel = CurrentProfile.Messages(MsgNr).ButtonLabel
		dlgEditMessage.MessageText = CurrentProfile.Messages(MsgNr).Message

		If dlgEditMessage.ShowDialog() = Windows.Forms.DialogResult.OK Then   'Display dialog
			CurrentProfile.Messages(MsgNr).ButtonLabel = dlgEditMessage.MessageLabel
			CurrentProfile.Messages(MsgNr).Message = dlgEditMessage.MessageText
			SaveProfile(CurrentProfile, dsProfiles, "")						 'Save new message to profiles data
			DisplayProfile(CurrentProfile)						   'Display new message in button
		End If
	End Sub


	Private Sub RepeatMessage(ByVal MsgNr As Short)														   'Repeat message
		Try
			If ActiveProfile = "" Then
				MsgBox("You must select a profile before trying to send a message!", MsgBoxStyle.Exclamation, "NO PROFILE")
				Exit Sub
			End If

			If CurrentMessage <> NO_MESSAGE Then Exit Sub

			RepeatMsgNr = MsgNr						  'Flag repeating message

			Do While RepeatMsgNr <> NO_MESSAGE					  'Loop while repeat is on
				Do While WinkeyerIsBusy()				'Wait for WinKeyer to become available
					Application.DoEvents()
				Loop
				If RepeatMsgNr = NO_MESSAGE Then Exit Do		  'Stopped while waiting

				SendMessage(MsgNr)						  'Send message
				TimeDelay(RepeatDelay, True)			   'Pause during repeat delay
				Application.DoEvents()
			Loop

			CurrentMessage = NO_MESSAGE

		Catch Excep As Exception
			MsgBox(Excep.TargetSite.ToString + ":  " + Excep.Message, MsgBoxStyle.Critical, "UNEXPECTED ERROR!")
			End

		End Try
	End Sub


	Private Sub SendBuffer()					   'Send text currently in buffer
		SendingBuffer = True

		Do While rtbBuffer.Text.Length > 0
			Dim strBuffer As String
			If Mid(rtbBuffer.Text, 1, 1) = "\" Then
				strBuffer = Chr(WinKeyer_MergeLetters(0)) & Mid(rtbBuffer.Text, 2, 2)						  'Copy ascii 6 (merge letters) & 2 letters from buffer
				rtbBuffer.Text = Mid(rtbBuffer.Text, 4)				 'Delete 3 letters from buffer

			Else
				strBuffer = Mid(rtbBuffer.Text, 1, 1)					 'Copy next letter from buffer
				rtbBuffer.Text = Mid(rtbBuffer.Text, 2)				  'Delete first letter from buffer
			End If

			Dim bytes(strBuffer.Length - 1) As Byte				  'Copy letters to byte array
			For i As Integer = 1 To strBuffer.Length
				bytes(i - 1) = Asc(Mid(strBuffer, i, 1))
			Next

			SendData(bytes)			   'Send byte array to WinKeyer

			My.Application.DoEvents()
		Loop

		SendingBuffer = False
	End Sub


	Private Sub SendMessage(ByVal MsgNr As Short)							   'Send a transmitter memory message
		Try
			If ActiveProfile = "" Then
				MsgBox("You must select a profile before trying to send a message!", MsgBoxStyle.Exclamation, "NO PROFILE")
				Exit Sub
			End If

			Do While SendingBuffer
				SendBuffer()							'Pressed while the buffer is sent, whose loop can't resume until this returns: send the rest first
			Loop

			Dim strMessage As String = CurrentProfile.Messages(MsgNr).Message
			CurrentMessage = MsgNr

			Dim byteSpace() As Byte = {32}		  'Buffer a space
			SendData(byteSpace)

			Dim byteData() As Byte = {}
			Dim Pos1 As Integer, Pos2 As Integer, segLength As Integer			  'Copy message to byte array
			Dim strPre As String, strMac As String, strPost As String

			Do While InStr(strMessage, "{") > 0									   'Process each message segment
				Pos1 = InStr(strMessage, "{")
				Pos2 = InStr(Pos1, strMessage, "}")
				If Pos2 = 0 Then Exit Do			'No closing brace: the rest is sent as text
				segLength = Pos2 - Pos1 + 1

				strPre = Mid(strMessage, 1, Pos1 - 1)
				strMac = Mid(strMessage, Pos1, segLength)
				strPost = Mid(strMessage, Pos2 + 1)

				byteData = AppendToArray(byteData, strPre)		 'Send text preceeding macro
				byteData = AppendToArray(byteData, ExpandMacro(strMac))			'Send macro

				strMessage = strPost					  'Process text after macro 
			Loop

			byteData = AppendToArray(byteData, strMessage)


			For i As Integer = 0 To byteData.Length - 1			   'Replace any \ in send data with WinKeyer merge Letters
				If byteData(i) = Asc("\") Then byteData(i) = WinKeyer_MergeLetters(0)
			Next

			SendData(byteData)

		Catch Excep As Exception
			MsgBox(Excep.TargetSite.ToString + ":  " + Excep.Message, MsgBoxStyle.Critical, "UNEXPECTED ERROR!")
			End

		End Try
	End Sub


	Private Sub SetCWspeed(ByVal intSpeed As Integer)						  'Validate CW speed value then set CW speed
		tsudCWspeed.Value = Math.Min(Math.Max(intSpeed, tsudCWspeed.Minimum), tsudCWspeed.Maximum)
		CWspeed = tsudCWspeed.Value
		SetWinKeyerSpeed(CWspeed)
	End Sub


	Private Sub SetupSpeedPot()												   'Set speed pot parameters
		Dim byteBuffer(3) As Byte
		byteBuffer(0) = WinKeyer_SetupSpeedPot(0)
		byteBuffer(1) = SpeedPotMinimum
		byteBuffer(2) = SpeedPotRange
		byteBuffer(3) = 0										   'No speed range
		SendData(byteBuffer)
	End Sub


	Private Sub SetupToolStrip()											   'Create toolstrip items
		'	*** Create toolstrip items ***

		tscomboProfile = New ToolStripComboBox									'Profile dropdown menu
		tscomboProfile.Name = "tscomboProfile"
		tscomboProfile.ToolTipText = "Select profile"
		tscomboProfile.ComboBox.Items.Clear()
		If Not IsNothing(ProfileList) Then tscomboProfile.Items.AddRange(ProfileList)
		AddHandler tscomboProfile.SelectedIndexChanged, AddressOf tscomboProfile_SelectedIndexChanged
		AddHandler tscomboProfile.KeyPress, AddressOf tscomboProfile_KeyPress

		tsbtnWinKeyer = New ToolStripButton										 'WinKeyer button
		tsbtnWinKeyer.Name = "tsbtnWinKeyer"
		tsbtnWinKeyer.DisplayStyle = ToolStripItemDisplayStyle.Text
		tsbtnWinKeyer.Text = "WinKeyer"
		tsbtnWinKeyer.ForeColor = Color.Black
		tsbtnWinKeyer.BackColor = Color.Pink
		tsbtnWinKeyer.ToolTipText = "Opn/Close connection to WinKeyer."

		tsbtnCW = New ToolStripButton											   'CW button
		tsbtnCW.Name = "tsbtnCW"
		tsbtnCW.DisplayStyle = ToolStripItemDisplayStyle.Text
		tsbtnCW.Text = "CW"
		tsbtnCW.ForeColor = Color.Black
		tsbtnCW.BackColor = Color.WhiteSmoke
		tsbtnCW.ToolTipText = ""

		tsbtnCWspeed = New ToolStripButton("Speed")											  'CW speed button
		tsbtnCWspeed.Name = "tsbtnCWspeed"
		tsbtnCWspeed.DisplayStyle = ToolStripItemDisplayStyle.Text
		tsbtnCWspeed.Text = "MorseKeyerEL ="
		tsbtnCWspeed.ForeColor = Color.Black
		tsbtnCWspeed.BackColor = Color.Pink
		tsbtnCWspeed.ToolTipText = "Click to have MorseKeyerEL control CW speed"

		tsudCWspeed = New ToolStripNumericUpDown									 'CW speed value
		AddHandler tsudCWspeed.ValueChanged, AddressOf tsudCWspeed_ValueChanged
		tsudCWspeed.Name = "tsudCWspeed"
		tsudCWspeed.Minimum = 5
		tsudCWspeed.Maximum = 99
		tsudCWspeed.Value = Math.Min(Math.Max(CWspeed, tsudCWspeed.Minimum), tsudCWspeed.Maximum)
		tsudCWspeed.ToolTipText = "Set MorseKeyerEL CW speed in words per minute (wpm),"

		tsbtnSpeedPot = New ToolStripButton									 'Speed pot status
		tsbtnSpeedPot.Name = "tsbtnSpeedPot"
		tsbtnSpeedPot.DisplayStyle = ToolStripItemDisplayStyle.Text
		tsbtnSpeedPot.Text = "Speed Pot = ##wpm"
		tsbtnSpeedPot.ToolTipText = "Click to have WinKeyer speed pot control CW speed."
		If UseSpeedPot Then
			tsbtnSpeedPot.BackColor = Color.PaleGreen
		Else
			tsbtnSpeedPot.BackColor = Color.LightPink
		End If

		Dim spacer1 As New ToolStripSeparator						   'Toolstrip spacer
		Dim spacer2 As New ToolStripSeparator						   'Toolstrip spacer

		tsbtnImmediate = New ToolStripButton						'Send immediately
		tsbtnImmediate.Name = "tsbtnImmediate"
		tsbtnImmediate.DisplayStyle = ToolStripItemDisplayStyle.Text
		tsbtnImmediate.Text = "Immediate"
		If SendImmediately Then
			lblInput.Text = "Text to Send -- Each character is sent when typed."
			tsbtnImmediate.BackColor = Color.PaleGreen
			tsbtnImmediate.ToolTipText = "'Send Immediately' is on."
		Else
			lblInput.Text = "Text to Send -- Press 'Enter' to send text."
			tsbtnImmediate.BackColor = Color.LightPink
			tsbtnImmediate.ToolTipText = "'Send Immediately' is off."
		End If

		Dim spacer3 As New ToolStripSeparator						   'Toolstrip spacer
		Dim spacer4 As New ToolStripSeparator						   'Toolstrip spacer

		Dim tsbtnSpacer As New ToolStripButton						   'Toolstrip spacer
		tsbtnSpacer.Text = "-------------------"

		tsbtnEditProfiles = New ToolStripButton						 'Edit profiles
		tsbtnEditProfiles.Name = "tsbtnEditProfiles"
		tsbtnEditProfiles.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		tsbtnEditProfiles.Image = My.Resources.pencil_yellow
		tsbtnEditProfiles.Text = "Profiles"
		tsbtnEditProfiles.ToolTipText = "Edit profiles."
		tsbtnEditProfiles.Alignment = ToolStripItemAlignment.Right

		tsbtnOptions = New ToolStripButton							'Options
		tsbtnOptions.Name = "tsbtnOptions"
		tsbtnOptions.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		tsbtnOptions.Image = My.Resources.tools_orange
		tsbtnOptions.Text = "Options"
		tsbtnOptions.ToolTipText = "Change program options."
		tsbtnOptions.Alignment = ToolStripItemAlignment.Right

		tsbtnHelp = New ToolStripButton							  'Help
		tsbtnHelp.Name = "tsbtnHelp"
		tsbtnHelp.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		tsbtnHelp.Image = My.Resources.help_olive
		tsbtnHelp.Text = "Help"
		tsbtnHelp.ToolTipText = "Display on-screen help."
		tsbtnHelp.Alignment = ToolStripItemAlignment.Right

		tsbtnAbout = New ToolStripButton							  'About
		tsbtnAbout.Name = "tsbtnAbout"
		tsbtnAbout.DisplayStyle = ToolStripItemDisplayStyle.ImageAndText
		tsbtnAbout.Image = My.Resources.info_blue
		tsbtnAbout.Text = "About"
		tsbtnAbout.ToolTipText = "Display program information."
		tsbtnAbout.Alignment = ToolStripItemAlignment.Right

		Dim spacer5 As New ToolStripSeparator					   'Toolstrip spacer


		'	*** Add to toolstrip ***

		tsMain.Items.AddRange({tscomboProfile, tsbtnWinKeyer, spacer1, tsbtnCW, spacer2, tsbtnCWspeed, tsudCWspeed, spacer3, tsbtnSpeedPot, spacer4, tsbtnImmediate, tsbtnAbout, tsbtnHelp, spacer5, tsbtnEditProfiles, tsbtnOptions})
		tsMain.GripStyle = ToolStripGripStyle.Hidden
	End Sub


	Private Sub SetWinKeyerSpeed(ByVal Speed As Integer)	  'Set WinKeyer speed
		Dim byteBuffer() As Byte = WinKeyer_SetSpeed
		ReDim Preserve byteBuffer(byteBuffer.Length)
		byteBuffer(byteBuffer.Length - 1) = Speed
		SendData(byteBuffer)
	End Sub


	Private Sub StopSending()										  'Clear text buffer, stop current cw, and stop repeat
		Try
			rtbBuffer.Text = ""
			CurrentMessage = NO_MESSAGE
			RepeatMsgNr = NO_MESSAGE

			SendData(WinKeyer_ClearBuffer)

		Catch Excep As Exception
			MsgBox(Excep.TargetSite.ToString + ":  " + Excep.Message, MsgBoxStyle.Critical, "UNEXPECTED ERROR!")
			LogException(Excep, True)
			End

		End Try
	End Sub


	Private Sub UpdateStatus(ByVal StatusByte As Byte)			'Decode status and set associated status items
		WinkeyerStatus = StatusByte

		If WinkeyerIsBusy() Then								   'Is WinKeyer busy?
			tsbtnCW.BackColor = Color.Yellow					   'Yes.  Set yellow
		Else
			tsbtnCW.BackColor = Color.WhiteSmoke					   'No.  Set to background color
			CurrentMessage = NO_MESSAGE										 'Change current message to none
		End If

		If WinkeyerPaddleBreakIn() Then StopSending()	   'if break-in flag is set, cancel current output & buffer
	End Sub


	'   *** Event Handlers ***

	Private Sub frmMorseKeyer_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.FormClosing
		'On closing, set window back to normal size (so position is saved properly), save window position,  dispose of any unused objects, and end the program
		HostMode = False																		 'Turn off host mode
		comWinKeyer.Close()
		Me.WindowState = FormWindowState.Normal
		MainWindowPosition = Me.Location
		SaveXMLdata(SetupFileName, dsSetup, "")

		If Not ExitInProgress Then ExitProgram(False)
	End Sub


	Private Sub frmMorseKeyer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
		Dim FuncKeyNr As Integer = NO_MESSAGE
		If e.KeyCode = Keys.Escape Then							  'If escape key pressed, stop current and repeated transmissions
			StopSending()
			RepeatMsgNr = NO_MESSAGE
			e.Handled = True
		ElseIf IsFunctionKey(e, FuncKeyNr, False, False, False) Then		 'Was a function key pressed?
			If e.Control Then									'Was a function key and the control key pressed?
				QuickEditMessage(FuncKeyNr)						 'Yes.  Quick edit.

			ElseIf CurrentMessage = NO_MESSAGE Then						   'If not
				If e.Alt Then
					RepeatMessage(FuncKeyNr)				   'If alt is held, repeat message
				Else
					SendMessage(FuncKeyNr)					   'otherwise, send message
				End If

			ElseIf FuncKeyNr = CurrentMessage Then					 'If the same message button is pressed
				StopSending()										   'Stop all transmissions
				RepeatMsgNr = NO_MESSAGE									   'Set repeat flag to no repeat
			End If

			e.Handled = True	   'Mark keypress as handled
		End If
	End Sub


	Private Sub frmMorseKeyer_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False	  'Insures tmrMain can modify controls owned by other threads.

		IsStartUp = True
		Try
			Dim strError As String = ""

			InitASCII()									'Initialize ascii lookup table
			InitializeProgramInfo(2)
			DisplayDonationScreen(True, True)
			frmSplash.Display(MyName, "Version " & MyVersion, "CW Memory Keyer Program", MyCopyright, 2, False, False)

			SetupFileName = MyDataPath & MyName & ".xml"		 'Attempt to load setup file
			If Not My.Computer.FileSystem.FileExists(SetupFileName) Then Throw New ApplicationException("Setup file not found!")
			If Not LoadXMLdata(SetupFileName, dsSetup, Nothing, strError) Then Throw New ApplicationException(strError)

			strProfilesFile = MyDataPath & "Profiles.xml"				'Attempt to load profiles file
			If Not My.Computer.FileSystem.FileExists(strProfilesFile) Then
				If Not CreateProfilesFile(strError) Then Throw New ApplicationException(strError)
			End If

			If Not LoadProfiles(strProfilesFile, dsProfiles, ProfileList, strError) Then						   'If profile data cannot load, display error and stop
				MsgBox("Error loading profile data!" & vbCrLf & vbCrLf & strError, MsgBoxStyle.Critical, "PROFILE DATA ERROR!")
				ExitProgram(False)
			End If

			SetupToolStrip()													'Create toolstrip items and add to ToolStrip1

			tscomboProfile.Items.Clear()								      'Clear profile list
			If Not IsNothing(ProfileList) Then tscomboProfile.Items.AddRange(ProfileList)

			Dim PortOpen As Boolean = False								'Open serial ports
			Do Until PortOpen																			 'Open serial ports
				If Not IsValidPortName(WinKeyerPort) Or MyCall.Length = 0 Then				  'If WinKeyer port or callsign are missing, show start-up dialog to provide them
					dlgStartup.ShowDialog()
					If dlgStartup.DialogResult <> DialogResult.OK Then ExitProgram(False)
				Else
					If OpenCOMport(comWinKeyer, WinKeyerPort, WinKeyerPortInfo, strError) Then						   'Open COM port for WinKeyer
						PortOpen = comWinKeyer.IsOpen
					Else
						If MsgBox("Error opening WinKeyer serial port!" & vbCrLf & vbCrLf & strError & vbCrLf & vbCrLf & "Reset serial port selection?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo, "SERIAL PORT ERROR!") = MsgBoxResult.Yes Then
							WinKeyerPort = ""
						Else
							ExitProgram(False)
						End If
					End If
				End If
			Loop

			ReDim RcvdData(-1)																	'Initialize dynamic byte array

			If IsValidPortName(InputPort) Then										 'If input port is selected, open it
				If Not OpenCOMport(comInput, InputPort, InputPortInfo, strError) Then
					MsgBox("Error opening input serial port!" & vbCrLf & vbCrLf & "ERROR:  " & strError & vbCrLf & vbCrLf & "Input serial port selection reset to 'None'.", MsgBoxStyle.Exclamation, "SERIAL PORT ERROR!")
					InputPort = "None"
				End If
			End If

			CurrentMessage = NO_MESSAGE											  'Set current message to: none

			frmSplash.Close()														  'Close splash screen

			If IsValidPortName(WinKeyerPort) Then InitializeWinKeyer()  'Initialize WinKeyer if valid port

			Me.Show()																			'Show main screen
			Me.Location = MainWindowPosition
			Me.TopMost = AlwaysOnTop
			RepeatMsgNr = NO_MESSAGE														  'Initialize repeat message # to none
			If ProfilesOkay() Then
				If ActiveProfile.Length = 0 Then						  'If no active profile has been selected, assign an empty profile
					CurrentProfile.Initialize()
				Else
					If Not GetProfile(ActiveProfile, CurrentProfile, strError) Then		'Otherwise, try to get the active profile
						If strError Like "*No profile found*" Then
							CurrentProfile.Initialize()					'This error is okay; use empty profile instead
						Else
							Throw New ApplicationException(strError)		 'Display any other errors
						End If
					End If
				End If
				DisplayProfile(CurrentProfile)
			End If

			If UseSpeedPot Then										' Set CW speed
				SetWinKeyerSpeed(0)												   ' If using speed pot, set initial speed to 0
			Else
				SetCWspeed(CWspeed)												   'If not, set initial speed to CW speed value
			End If

			DisplaySendImmediately()												   'Set send immediately text/colors

			rtbBuffer.Focus()														   'Set focus to text buffer

			tmrMain.Interval = 100
			tmrMain.Enabled = True

			If UseSpeedPot Then SetupSpeedPot()	   'If using speed pot, initialize
			SpeedPotHasControl = UseSpeedPot


		Catch Excep As Exception
			MsgBox(Excep.TargetSite.ToString + ":  " + Excep.Message, MsgBoxStyle.Critical, "UNEXPECTED ERROR!")
			End

		End Try
		IsStartUp = False
	End Sub


	Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbort.Click
		StopSending()
		rtbBuffer.Focus()					  'Set focus to text buffer
	End Sub


	Private Sub btnMessage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnMessage01.MouseUp, btnMessage02.MouseUp, btnMessage03.MouseUp, btnMessage04.MouseUp, btnMessage05.MouseUp, btnMessage06.MouseUp, btnMessage07.MouseUp, btnMessage08.MouseUp, btnMessage09.MouseUp, btnMessage10.MouseUp, btnMessage11.MouseUp, btnMessage12.MouseUp
		Dim MsgNr As Short = (Val(Replace(sender.name, "btnMessage", "")) - 1)

		Select Case e.Button
			Case Windows.Forms.MouseButtons.Left
				If Control.ModifierKeys = Keys.Control Then							 'If control key down with left click, quick edit
					QuickEditMessage(MsgNr)
				ElseIf CurrentMessage = MsgNr Or RepeatMsgNr = MsgNr Then	   'If no control key, message being sent or repeated?
					StopSending()				   'Yes.  Stop
				ElseIf CurrentProfile.Messages(MsgNr).Message.Length > 0 Then
					SendMessage(MsgNr)			 ' No.  and message defined, send message
				End If

			Case Windows.Forms.MouseButtons.Right
				If RepeatOn And RepeatDelay > 0 Then
					If CurrentMessage = MsgNr OrElse RepeatMsgNr = MsgNr Then
						StopSending()
					ElseIf CurrentProfile.Messages(MsgNr).Message.Length > 0 Then
						RepeatMessage(MsgNr)
					End If
				End If
		End Select
		rtbBuffer.Focus()					  'Set focus to text buffer
	End Sub


	Private Sub Clear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlClear.Click, lblClear.Click
		txtCall.Text = ""
		txtName.Text = ""
	End Sub


	Private Sub comInput_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles comInput.DataReceived
		Try
			If comInput.BytesToRead > 0 Then
				SendData(WinKeyer_ClearBuffer)
				Dim byteData() As Byte
				Do While comInput.BytesToRead > 0					   'Get incoming data from external source
					ReDim Preserve byteData(comInput.BytesToRead - 1)
					comInput.Read(byteData, 0, byteData.Length)
					comWinKeyer.Write(byteData, 0, byteData.Length)
				Loop
			End If
		Catch Excep As Exception : End Try
	End Sub


	Private Sub comWinKeyer_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles comWinKeyer.DataReceived
		Try
			Dim byteData() As Byte

			Do While comWinKeyer.BytesToRead > 0					 'Process any data not discarded by tmrMain
				ReDim byteData(-1)			'Get incoming data from WinKeyer

				Do While comWinKeyer.BytesToRead > 0
					Dim nRead As Integer = byteData.Length
					ReDim Preserve byteData(nRead + comWinKeyer.BytesToRead - 1)
					comWinKeyer.Read(byteData, nRead, byteData.Length - nRead)
				Loop

				If comInput.IsOpen Then comInput.Write(byteData, 0, byteData.Length)				'Echo to input port if open
				ProcessReceivedData(byteData)	   'Process winkeyer values
			Loop

		Catch Excep As Exception : End Try
	End Sub


	Private Sub rtbBuffer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles rtbBuffer.KeyDown
		Dim FuncKeyNr As Short
		If e.Control Then																 'If ctrl key
			e.SuppressKeyPress = True										 '   Bypass control key
		ElseIf e.KeyCode = Keys.Escape Then									   'If Esc key
			StopSending()											  '   Stop sending
			e.SuppressKeyPress = True										 '   Bypass escape key
		ElseIf IsFunctionKey(e, FuncKeyNr, False, False, False) Then							   'If function key
			If CurrentMessage = NO_MESSAGE Then										    'If no message is being sent
				If e.Alt Then													 'If alt is held, repeat message
					RepeatMessage(FuncKeyNr)
				Else																 'otherwise, send message
					SendMessage(FuncKeyNr)
				End If
			ElseIf FuncKeyNr = CurrentMessage Then												'If the same message button is pressed	   
				RepeatMsgNr = NO_MESSAGE									  '   Set repeat flag to no repeat
				StopSending()										  '   Stop all transmissions
			End If
			e.SuppressKeyPress = True										  '    Bypass function key press
		ElseIf e.Alt Then												  'If alt key
			e.SuppressKeyPress = True										 '   Bypass alt key
		ElseIf e.KeyCode = Keys.Enter Then															'If enter key
			If Not SendImmediately Then SendBuffer()						   '	When not sending immediately, send the buffer
			e.SuppressKeyPress = True										  '   Bypass enter key
		End If
	End Sub


	Private Sub rtbBuffer_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles rtbBuffer.KeyPress
		e.KeyChar = UCase(e.KeyChar)									 'capitalize all keys pressed
		If RepeatMsgNr <> NO_MESSAGE Then StopSending()						  'Stop sending current message if new key pressed
	End Sub


	Private Sub rtbBuffer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rtbBuffer.TextChanged
		HighlightProsigns(rtbBuffer)
	End Sub


	Private Sub tmrMain_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMain.Tick
		tmrMain.Enabled = False

		If SpeedPotSpeed = 0 Then										 'If speed pot value is not yet known, read speed pot 
			SendData(WinKeyer_GetSpeedPot)
			SendData(New Byte() {Asc(" ")})												  'Send space to trigger WinKeyer response (for displays)
		End If

		Dim strSpeedButton As String = "Speed Pot = " & SpeedPotSpeed
		If tsbtnSpeedPot.Text <> strSpeedButton Then tsbtnSpeedPot.Text = strSpeedButton : tsMain.PerformLayout()		'Mono leaves the right-hand items out of the layout its text change starts
		Dim strSpeed As String = TitleText & " -- " & CurrentProfile.Name
		If UseSpeedPot Then
			strSpeed += " -- CW Speed = " & SpeedPotSpeed & " wpm"
		Else
			strSpeed += " -- CW Speed = " & CWspeed & " wpm"
		End If
		If Text <> strSpeed Then Text = strSpeed

		pnlMain.Enabled = HostMode

		Dim nr As Short
		For nr = 0 To NR_BUTTONS - 1			'Set message button background color
			If nr = CurrentMessage Then
				MessageButtonColor(nr) = Color.LightPink
			ElseIf nr = RepeatMsgNr Then
				MessageButtonColor(nr) = Color.Yellow
			Else
				MessageButtonColor(nr) = Color.WhiteSmoke
			End If
		Next nr

		If SendImmediately AndAlso Not SendingBuffer AndAlso Not EnteringProsign() AndAlso rtbBuffer.Text.Length > 0 Then SendBuffer()

		SendData(WinKeyer_RequestWinkeyerStatus)
		tmrMain.Enabled = True
	End Sub


	Private Sub txt_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCall.KeyPress, txtName.KeyPress
		e.KeyChar = UCase(e.KeyChar)									  'capitalize all keys pressed
	End Sub


	Private Sub txtCall_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCall.TextChanged
		DisplayProfile(CurrentProfile)
	End Sub


	Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
		DisplayProfile(CurrentProfile)
	End Sub


	Private Sub tscomboProfile_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
		e.Handled = True
	End Sub


	Private Sub tscomboProfile_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)			'Select profile from ToolStrip combo box
		If Not IsNothing(ProfileList) Then
			For i As Integer = 0 To ProfileList.Length - 1
				If tscomboProfile.Text = ProfileList(i) Then
					ActiveProfile = ProfileList(i)

					Dim strError As String = ""
					If Not GetProfile(ActiveProfile, CurrentProfile, strError) Then
						MsgBox("Error getting profile data!" & vbCrLf & vbCrLf & strError, MsgBoxStyle.Exclamation, "PROFILE DATA ERROR!")
						CurrentProfile.Initialize()
					End If

					DisplayProfile(CurrentProfile)
					If CurrentProfile.Speed >= 5 And Not UseSpeedPot Then SetCWspeed(CurrentProfile.Speed)
					Exit For
				End If
			Next i
		End If
		rtbBuffer.Focus()					  'Set focus to text buffer
	End Sub


	Private Sub tsudCWspeed_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)	   'If spin buttons are used, capture numeric value spinner change and set CW speed to value (if not speed pot control)
		If Not IsStartUp AndAlso Not UseSpeedPot Then SetCWspeed(tsudCWspeed.Value)

		rtbBuffer.Focus()					  'Set focus to text buffer
	End Sub


	Private Sub tsMain_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles tsMain.ItemClicked
		tmrMain.Enabled = False

		Dim strError As String = ""

		MainWindowPosition = Me.Location
		Me.TopMost = False

		Select Case e.ClickedItem.Name
			Case "tsbtnAbout"
				frmAboutWithDonations.ShowDialog()
				frmAboutWithDonations.Dispose()
				rtbBuffer.Focus()					  'Set focus to text buffer
			Case "tsbtnEditProfiles"
				dlgEditProfiles.ShowDialog()
				dlgEditProfiles.Dispose()
				If Not LoadProfiles(strProfilesFile, dsProfiles, ProfileList, strError) Then Throw New ApplicationException("Error loading profiles!" & vbCrLf & vbCrLf & "ERROR:  " & strError)
				tscomboProfile.Items.Clear()
				If Not IsNothing(ProfileList) Then tscomboProfile.Items.AddRange(ProfileList)
				ActiveProfile = ""
				CurrentProfile.Initialize()
				DisplayProfile(CurrentProfile)
				rtbBuffer.Focus()					  'Set focus to text buffer
			Case "tsbtnHelp"
				frmHelp.ShowDialog()
				frmHelp.Dispose()
				rtbBuffer.Focus()					  'Set focus to text buffer
			Case "tsbtnOptions"
				dlgOptions.ShowDialog()
				dlgOptions.Dispose()

				If Not OpenCOMport(comWinKeyer, WinKeyerPort, WinKeyerPortInfo, strError) Then			  'Open COM port for WinKeyer
					MsgBox("Error opening WinKeyer serial port!" & vbCrLf & vbCrLf & "ERROR:  " & strError, MsgBoxStyle.Exclamation, "SERIAL PORT ERROR!")
				End If
				If IsValidPortName(InputPort) Then							'Optionally open COM port for input data
					If Not OpenCOMport(comInput, InputPort, InputPortInfo, strError) Then
						MsgBox("Error opening input serial port!" & vbCrLf & vbCrLf & "ERROR:  " & strError & vbCrLf & vbCrLf & "Input serial port selection reset to 'None'.", MsgBoxStyle.Exclamation, "SERIAL PORT ERROR!")
						InputPort = "None"
					End If
				End If

				HostMode = False
				InitializeWinKeyer()
				TopMost = AlwaysOnTop
				DisplayProfile(CurrentProfile)
				rtbBuffer.Focus()					  'Set focus to text buffer

			Case "tsbtnCWspeed"
				SpeedPotHasControl = False
				rtbBuffer.Focus()					  'Set focus to text buffer

			Case "tsbtnSpeedPot"
				SpeedPotHasControl = True
				rtbBuffer.Focus()					  'Set focus to text buffer

			Case "tsbtnImmediate"
				SendImmediately = Not SendImmediately			   'Toggle send immediately flag & display
				DisplaySendImmediately()
				rtbBuffer.Focus()					  'Set focus to text buffer

			Case "tsbtnWinKeyer"
				HostMode = Not HostMode						   'Open/close WinKeyer and set WinKeyer mode (set to host mode to communicate)
				rtbBuffer.Focus()					  'Set focus to text buffer
		End Select

		TopMost = AlwaysOnTop
		tmrMain.Enabled = True
	End Sub

End Class
