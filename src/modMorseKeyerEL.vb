' Holds the shared state and helper routines that the program's forms use: setup values and device
' command bytes kept in the setup DataSet, the profile data, and small conversion helpers. Setup
' properties all pass through SetupDataParameter, which reads from dsSetup and, on every write,
' saves the whole setup file to SetupFileName. Profiles live in dsProfiles as a Profiles table and
' a Buttons table linked by profile name. LoadProfiles loads that file, repairs its column set and
' fills the sorted name list; GetProfile, SaveProfile and DeleteProfile then move one profile
' between those tables and a strucProfile with twelve message slots. The remaining functions parse
' and format port settings, points, function keys and byte buffers, and highlight backslash
' prosigns in a RichTextBox.
Imports System.IO.Ports

Module modMorseKeyerEL

   Friend SetupFileName As String
   ''' <summary>
   ''' Holds the Setup table (name/value pairs) and the Commands table that the properties below
   ''' read; each property setter writes the whole DataSet back to SetupFileName.
   ''' </summary>
   Friend dsSetup As DataSet

   Friend strCodeFile As String
   Friend dsCode As DataSet
   Friend MorseCode() As strucCode = Nothing

   Friend strProfilesFile As String
   Friend dsProfiles As DataSet
   ''' <summary>
   ''' Sorted profile names; ProfilesOkay treats Nothing here as having no usable profiles.
   ''' </summary>
   Friend ProfileList() As String = Nothing

   Friend ExitFlag As Boolean
   Friend CurrentProfile As strucProfile
   ''' <summary>
   ''' Button index meaning no message: given for a key that is not F1 to F12, and held while no
   ''' message is sent or repeated.
   ''' </summary>
   Friend Const NO_MESSAGE As Short = -1
   ''' <summary>
   ''' Count of message buttons per profile; strucProfile.Initialize and SaveProfile size and fill
   ''' exactly this many slots, numbered 0 to NR_BUTTONS - 1.
   ''' </summary>
   Friend Const NR_BUTTONS As Short = 12

#Region "Structures, Enumerations, ..."

   Friend Structure strucProfile
      Dim Name As String
      Dim Speed As Integer
      Dim Messages() As strucMessage

      ''' <summary>
      ''' Resets the profile to an empty name, speed 20 and twelve blank messages whose ButtonNr
      ''' matches their index. GetProfile calls this first, so slots with no stored row stay blank
      ''' but correctly numbered.
      ''' </summary>
      Friend Sub Initialize()
         Name = ""
         Speed = 20
         ReDim Messages(NR_BUTTONS - 1)
         For i As Byte = 0 To NR_BUTTONS - 1
            Messages(i).ButtonNr = i
            Messages(i).ButtonLabel = ""
            Messages(i).Message = ""
         Next i
      End Sub
   End Structure
   ''' <summary>
   ''' Serial settings kept in setup as text such as "9600,None,8,One": baud, parity name, data bits
   ''' and stop-bits name, in that order.
   ''' </summary>
   Friend Structure strucCOMportInfo
      Dim Baud As Integer
      Dim Parity As Parity
      Dim DataBits As Integer
      Dim StopBits As StopBits
   End Structure

   Friend Structure strucCode
      Dim Character As String
      Dim Prosign As String
      Dim Code As String
   End Structure

   Friend Structure strucMessage
      Dim ButtonNr As Integer
      Dim ButtonLabel As String
      Dim Message As String
   End Structure

#End Region   'STRUCTURES

#Region "Setup"

#Region "Setup File"
   ''' <summary>
   ''' Central accessor for one named setup value, looked up in the Setup table by ParameterName.
   ''' The getter hands strDefault on to GetDataSetValue. The setter stores the value and then
   ''' immediately saves the setup file, so each property assignment costs one file write.
   ''' </summary>
   Private Property SetupDataParameter(ByVal strParameter As String, Optional ByVal strDefault As String = Nothing) As String
      Get
         Dim errMsg As String = ""
         Dim tmpValue As String = ""
         If GetDataSetValue(dsSetup, "Setup", "ParameterName", strParameter, "ParameterValue", tmpValue, strDefault, errMsg) Then
            Return tmpValue
         Else
            ' On failure the user is told and the literal marker text is returned in place of a
            ' value; callers that convert with CInt or CBool get that marker text as input.
            MsgBox("Error getting '" & strParameter & "' value!" & vbNewLine & vbNewLine & errMsg, MsgBoxStyle.Exclamation, "ERROR SETTING SETUP PARAMETER!")
            Return "***ERROR***"
         End If
      End Get
      Set(ByVal value As String)
         Dim errMsg As String = ""
         If Not SetDataSetValue(dsSetup, "Setup", "ParameterName", strParameter, "ParameterValue", value, errMsg) Then
            MsgBox("Error setting '" & strParameter & "' value!" & vbNewLine & vbNewLine & errMsg, MsgBoxStyle.Exclamation, "ERROR SETTING SETUP PARAMETER!")
         Else
            ' Saving only runs after the value was stored, so a failed store never writes the
            ' file.
            If Not SaveXMLdata(SetupFileName, dsSetup, errMsg) Then
               MsgBox("Error setup data!" & vbNewLine & vbNewLine & errMsg, MsgBoxStyle.Exclamation, "ERROR SAVING SETUP DATA!")
            End If
         End If
      End Set
   End Property

   Friend Property ActiveProfile() As String
      Get
         Return SetupDataParameter("ActiveProfile")
      End Get
      Set(ByVal value As String)
         SetupDataParameter("ActiveProfile") = value
      End Set
   End Property

   Friend Property AlwaysOnTop() As Boolean
      Get
         ' Stored as the text CStr gives for a Boolean, "True" or "False", which CBool reads back.
         Return CBool(SetupDataParameter("AlwaysOnTop", "False"))
      End Get
      Set(ByVal value As Boolean)
         SetupDataParameter("AlwaysOnTop") = CStr(value)
      End Set
   End Property

   Friend Property CWspeed() As Integer
      Get
         ' No default is passed here, so the stored text must already be a number CInt accepts.
         Return CInt(SetupDataParameter("CWspeed"))
      End Get
      Set(ByVal value As Integer)
         SetupDataParameter("CWspeed") = CStr(value)
      End Set
   End Property

   Friend Property EditMessageWindowPosition() As Point
      Get
         ' The setter stores Point.ToString, for example "{X=120,Y=45}"; StringToPoint strips the
         ' braces, letters and equals signs to read it back. The default "0,0" parses to the
         ' origin.
         Return StringToPoint(SetupDataParameter("EditMessageWindowPosition", "0,0"))
      End Get
      Set(ByVal value As Point)
         SetupDataParameter("EditMessageWindowPosition") = value.ToString
      End Set
   End Property

   Friend Property EditProfilesWindowPosition() As Point
      Get
         Return StringToPoint(SetupDataParameter("EditProfilesWindowPosition", "0,0"))
      End Get
      Set(ByVal value As Point)
         SetupDataParameter("EditProfilesWindowPosition") = value.ToString
      End Set
   End Property

   Friend Property InputPort() As String
      Get
         Return SetupDataParameter("InputPort")
      End Get
      Set(ByVal value As String)
         SetupDataParameter("InputPort") = value
      End Set
   End Property

   Friend Property InputPortInfo() As strucCOMportInfo
      Get
         ' The default text follows the same field order that COMportInfoFromString expects.
         Return COMportInfoFromString(SetupDataParameter("InputPortInfo", "9600,None,8,One"))
      End Get
      Set(ByVal value As strucCOMportInfo)
         SetupDataParameter("InputPortInfo") = COMportInfoToString(value)
      End Set
   End Property

   Friend Property MainWindowPosition() As Point
      Get
         Return StringToPoint(SetupDataParameter("MainWindowPosition", "0,0"))
      End Get
      Set(ByVal value As Point)
         SetupDataParameter("MainWindowPosition") = value.ToString
      End Set
   End Property

   Friend Property MyCall() As String
      Get
         ' Upper-cased both when stored and when read, so a value edited directly in the file is
         ' still returned in capitals.
         Return UCase(SetupDataParameter("MyCall"))
      End Get
      Set(ByVal value As String)
         SetupDataParameter("MyCall") = UCase(value)
      End Set
   End Property

   Friend Property OptionsWindowPosition() As Point
      Get
         Return StringToPoint(SetupDataParameter("OptionsWindowPosition", "0,0"))
      End Get
      Set(ByVal value As Point)
         SetupDataParameter("OptionsWindowPosition") = value.ToString
      End Set
   End Property

   Friend Property RepeatDelay() As Integer
      Get
         ' Val reads only the leading number, so "3.7s" gives 3.7, which CInt rounds to 4; text
         ' with no leading number gives 0 instead of an exception.
         Return CInt(Val(SetupDataParameter("RepeatDelay", "1")))
      End Get
      Set(ByVal value As Integer)
         SetupDataParameter("RepeatDelay") = CStr(value)
      End Set
   End Property

   Friend Property RepeatOn() As Boolean
      Get
         Return CBool(SetupDataParameter("RepeatOn", "False"))
      End Get
      Set(ByVal value As Boolean)
         SetupDataParameter("RepeatOn") = CStr(value)
      End Set
   End Property

   Friend Property SendImmediately() As Boolean
      Get
         Return CBool(SetupDataParameter("SendImmediately", "False"))
      End Get
      Set(ByVal value As Boolean)
         SetupDataParameter("SendImmediately") = CStr(value)
      End Set
   End Property

   Friend Property SpeedPotMinimum() As Integer
      Get
         Return CInt(SetupDataParameter("SpeedPotMinimum"))
      End Get
      Set(ByVal value As Integer)
         SetupDataParameter("SpeedPotMinimum") = CStr(value)
      End Set
   End Property

   Friend Property SpeedPotRange() As Integer
      Get
         Return CInt(SetupDataParameter("SpeedPotRange"))
      End Get
      Set(ByVal value As Integer)
         SetupDataParameter("SpeedPotRange") = CStr(value)
      End Set
   End Property

   Friend Property UseSpeedPot() As Boolean
      Get
         Return CBool(SetupDataParameter("UseSpeedPot", "False"))
      End Get
      Set(ByVal value As Boolean)
         SetupDataParameter("UseSpeedPot") = CStr(value)
      End Set
   End Property

   Friend Property WinKeyerPort() As String
      Get
         Return SetupDataParameter("WinKeyerPort")
      End Get
      Set(ByVal value As String)
         SetupDataParameter("WinKeyerPort") = value
      End Set
   End Property

   Friend Property WinKeyerPortInfo() As strucCOMportInfo
      Get
         ' Default for this port differs from InputPortInfo: 1200 baud and two stop bits.
         Return COMportInfoFromString(SetupDataParameter("WinKeyerPortInfo", "1200,None,8,Two"))
      End Get
      Set(ByVal value As strucCOMportInfo)
         SetupDataParameter("WinKeyerPortInfo") = COMportInfoToString(value)
      End Set
   End Property
#End Region   'SETUP FILE

#Region "Setup -- Commands"
   ''' <summary>
   ''' Looks up a command in the Commands table and turns its text, hex byte values separated by
   ''' "|", into a byte array. When GetDataSetValue reports failure the result is an empty array.
   ''' Each WinKeyer_ property below calls this on every access, so edits to the table take effect
   ''' on the next read.
   ''' </summary>
   Private Function GetCommand(ByVal strCommandName As String) As Byte()
      Dim tmpValue As String = ""
      Dim errMsg As String = ""
      Dim tmpBytes As Byte() = {}
      If GetDataSetValue(dsSetup, "Commands", "CommandName", strCommandName, "CommandValue", tmpValue, Nothing, errMsg) Then
         ' For example "A|1F" splits into "A" and "1F", giving the bytes 10 and 31; the array
         ' always has one byte per segment.
         Dim s() As String = Split(tmpValue, "|")
         ReDim tmpBytes(s.Length - 1)
         For i As Integer = 0 To s.Length - 1
            ' A segment of any other length leaves its byte at 0 rather than being skipped, so
            ' byte positions still line up with the segments.
            If s(i).Length = 1 Or s(i).Length = 2 Then tmpBytes(i) = Val("&H" & s(i))
         Next i
      End If
      Return tmpBytes
   End Function

   Friend ReadOnly Property WinKeyer_Reset() As Byte()
      Get
         ' All of the WinKeyer_ properties that follow share this pattern and differ only in the
         ' command name they look up.
         Return GetCommand("Reset")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_HostOpen() As Byte()
      Get
         Return GetCommand("HostOpen")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_HostClose() As Byte()
      Get
         Return GetCommand("HostClose")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_EchoTest() As Byte()
      Get
         Return GetCommand("EchoTest")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_PaddleA2D() As Byte()
      Get
         Return GetCommand("PaddleA2D")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SpeedA2D() As Byte()
      Get
         Return GetCommand("SpeedA2D")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_GetValues() As Byte()
      Get
         Return GetCommand("GetValues")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_GetCal() As Byte()
      Get
         Return GetCommand("GetCal")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetWK1() As Byte()
      Get
         Return GetCommand("SetWK1")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetWK2() As Byte()
      Get
         Return GetCommand("SetWK2")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_DumpEEPROM() As Byte()
      Get
         Return GetCommand("DumpEEPROM")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_LoadEEPROM() As Byte()
      Get
         Return GetCommand("LoadEEPROM")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SendMessage() As Byte()
      Get
         Return GetCommand("SendMessage")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_LoadX1Mode() As Byte()
      Get
         Return GetCommand("LoadX1Mode")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_Set9600() As Byte()
      Get
         Return GetCommand("Set9600")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_Set1200() As Byte()
      Get
         Return GetCommand("Set1200")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetWK3() As Byte()
      Get
         Return GetCommand("SetWK3")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_ReadVcc() As Byte()
      Get
         Return GetCommand("ReadVcc")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_LoadX2Mode() As Byte()
      Get
         Return GetCommand("LoadX2Mode")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SidetoneControl() As Byte()
      Get
         Return GetCommand("SidetoneControl")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetSpeed() As Byte()
      Get
         Return GetCommand("SetSpeed")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetWeight() As Byte()
      Get
         Return GetCommand("SetWeight")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetPTTLeadTail() As Byte()
      Get
         Return GetCommand("SetPTTLeadTail")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetupSpeedPot() As Byte()
      Get
         Return GetCommand("SetupSpeedPot")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetPauseState() As Byte()
      Get
         Return GetCommand("SetPauseState")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_GetSpeedPot() As Byte()
      Get
         Return GetCommand("GetSpeedPot")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_Backspace() As Byte()
      Get
         Return GetCommand("Backspace")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetPinConfig() As Byte()
      Get
         Return GetCommand("SetPinConfig")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_ClearBuffer() As Byte()
      Get
         Return GetCommand("ClearBuffer")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_KeyImmediate() As Byte()
      Get
         Return GetCommand("KeyImmediate")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetHSCW() As Byte()
      Get
         Return GetCommand("SetHSCW")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetFarnsWPM() As Byte()
      Get
         Return GetCommand("SetFarnsWPM")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetWinkeyerMode() As Byte()
      Get
         Return GetCommand("SetWinkeyerMode")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_LoadDefaults() As Byte()
      Get
         Return GetCommand("LoadDefaults")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_Set1stExt() As Byte()
      Get
         Return GetCommand("Set1stExt")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetKeyComp() As Byte()
      Get
         Return GetCommand("SetKeyComp")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetPaddleSwitchpoint() As Byte()
      Get
         Return GetCommand("SetPaddleSwitchpoint")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_NullCommand() As Byte()
      Get
         Return GetCommand("NullCommand")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SoftwarePaddle() As Byte()
      Get
         Return GetCommand("SoftwarePaddle")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_RequestWinkeyerStatus() As Byte()
      Get
         Return GetCommand("RequestWinkeyerStatus")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_PointerCommand() As Byte()
      Get
         Return GetCommand("PointerCommand")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_SetDitDahRatio() As Byte()
      Get
         Return GetCommand("SetDitDahRatio")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_PTTOnOff() As Byte()
      Get
         Return GetCommand("PTTOnOff")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_KeyBuffered() As Byte()
      Get
         Return GetCommand("KeyBuffered")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_Wait() As Byte()
      Get
         Return GetCommand("Wait")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_MergeLetters() As Byte()
      Get
         Return GetCommand("MergeLetters")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_BufferedSpeedChange() As Byte()
      Get
         Return GetCommand("BufferedSpeedChange")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_HCSWSpeedChange() As Byte()
      Get
         Return GetCommand("HCSWSpeedChange")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_CancelBufferedSpeedChange() As Byte()
      Get
         Return GetCommand("CancelBufferedSpeedChange")
      End Get
   End Property

   Friend ReadOnly Property WinKeyer_BufferedNOP() As Byte()
      Get
         Return GetCommand("BufferedNOP")
      End Get
   End Property

#End Region    'COMMANDS

#End Region    'SETUP

#Region "Data -- CWdatagram, Profile, Profiles"

   ''' <summary>
   ''' Checks the Profiles table of a loaded DataSet. A missing ProfileName column is fatal. A
   ''' missing DefaultSpeed column is added, given 20 on each row, and the file is saved again, so
   ''' the repair runs only once. Every error, including a missing Profiles table, ends in False
   ''' with the message in ErrMsg.
   ''' </summary>
   Friend Function CheckProfilesTableStructure(ByRef ds As DataSet, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         Dim bProfileName As Boolean = False
         Dim bDefaultSpeed As Boolean = False
         With ds.Tables("Profiles")
            ' dc is typed Object, so ColumnName is resolved by late binding at run time.
            For Each dc As Object In .Columns
               Select Case dc.columnname
                  Case "ProfileName"
                     bProfileName = True
                  Case "DefaultSpeed"
                     bDefaultSpeed = True
               End Select
            Next dc
            If Not bProfileName Then Throw New System.ApplicationException("'Profiles' table structure is corrupt & cannot be recovered.  Primary key column is missing.")
            ' The added column matches the one CreateProfilesFile builds: Int32, not nullable,
            ' default 20.
            If Not bDefaultSpeed Then
               Dim dc As New DataColumn("DefaultSpeed", System.Type.GetType("System.Int32"))
               dc.AllowDBNull = False
               dc.AutoIncrement = False
               dc.Unique = False
               dc.DefaultValue = 20
               .Columns.Add(dc)
               Dim dr() As DataRow = .Select
               For i As Integer = 0 To dr.Length - 1
                  dr(i)("DefaultSpeed") = 20
               Next i
               ' Changes are committed before the save, so the rewritten file holds the new column
               ' as plain data.
               .AcceptChanges()
               ds.AcceptChanges()
               If Not SaveXMLdata(strProfilesFile, ds, ErrMsg) Then Throw New System.ApplicationException(ErrMsg)
            End If
         End With
         Return True
      Catch ex As System.Exception
         ErrMsg = ex.Message
         Return False
      End Try
   End Function
   ''' <summary>
   ''' Parses "baud,parity,databits,stopbits", for example "1200,None,8,Two" gives Baud 1200,
   ''' Parity.None, DataBits 8 and StopBits.Two. Fewer than four fields, or a non-numeric baud or
   ''' data-bits value, raises an exception to the caller.
   ''' </summary>
   Friend Function COMportInfoFromString(ByVal strInfo As String) As strucCOMportInfo
      Dim s() As String = Split(strInfo, ",")
      Dim PortInfo As New strucCOMportInfo
      PortInfo.Baud = CInt(s(0))
      ' Names are matched exactly against the enum names, so a name that matches no case leaves
      ' the field at the enum's zero value.
      Select Case s(1)
         Case System.Enum.GetName(GetType(Parity), Parity.None)
            PortInfo.Parity = Parity.None
         Case System.Enum.GetName(GetType(Parity), Parity.Odd)
            PortInfo.Parity = Parity.Odd
         Case System.Enum.GetName(GetType(Parity), Parity.Even)
            PortInfo.Parity = Parity.Even
         Case System.Enum.GetName(GetType(Parity), Parity.Mark)
            PortInfo.Parity = Parity.Mark
         Case System.Enum.GetName(GetType(Parity), Parity.Space)
            PortInfo.Parity = Parity.Space
      End Select
      PortInfo.DataBits = CInt(s(2))
      Select Case s(3)
         Case System.Enum.GetName(GetType(StopBits), StopBits.One)
            PortInfo.StopBits = StopBits.One
         Case System.Enum.GetName(GetType(StopBits), StopBits.OnePointFive)
            PortInfo.StopBits = StopBits.OnePointFive
         Case System.Enum.GetName(GetType(StopBits), StopBits.Two)
            PortInfo.StopBits = StopBits.Two
      End Select
      Return PortInfo
   End Function
   ''' <summary>
   ''' Enum ToString yields the same names COMportInfoFromString matches, so the two functions
   ''' round-trip a setting.
   ''' </summary>
   Friend Function COMportInfoToString(ByVal PortInfo As strucCOMportInfo) As String
      Dim strInfo(3) As String
      strInfo(0) = CStr(PortInfo.Baud)
      strInfo(1) = PortInfo.Parity.ToString
      strInfo(2) = CStr(PortInfo.DataBits)
      strInfo(3) = PortInfo.StopBits.ToString
      Return Join(strInfo, ",")
   End Function
   ''' <summary>
   ''' Builds a new profiles DataSet with a Profiles table and a Buttons table, seeds it with a
   ''' profile named "Default" and one button, and writes it to strProfilesFile, creating the data
   ''' folder if needed. Returns the save result, or False with ErrMsg on an exception.
   ''' </summary>
   Friend Function CreateProfilesFile(Optional ByRef ErrMsg As String = "") As Boolean
      Try
         Dim dc As DataColumn

         Dim dtProfiles As New DataTable("Profiles")
         '==========================================================================================
         dc = New DataColumn("ProfileName", System.Type.GetType("System.String"))
         dc.AllowDBNull = False
         dc.AutoIncrement = False
         ' Profile names are unique in this table; the Buttons table repeats the name once per
         ' button row.
         dc.Unique = True
         dc.DefaultValue = ""
         dtProfiles.Columns.Add(dc)

         dc = New DataColumn("DefaultSpeed", System.Type.GetType("System.Int32"))
         dc.AllowDBNull = False
         dc.AutoIncrement = False
         dc.Unique = False
         dc.DefaultValue = 20
         dtProfiles.Columns.Add(dc)

         ' Only the name is supplied, so DefaultSpeed takes its column default of 20.
         dtProfiles.Rows.Add("Default")
         dtProfiles.AcceptChanges()

         Dim dtButtons As New DataTable("Buttons")
         '==========================================================================================
         dc = New DataColumn("ProfileName", System.Type.GetType("System.String"))
         dc.AllowDBNull = False
         dc.AutoIncrement = False
         dc.Unique = False
         dc.DefaultValue = ""
         dtButtons.Columns.Add(dc)

         dc = New DataColumn("ButtonNr", System.Type.GetType("System.Byte"))
         dc.AllowDBNull = False
         dc.AutoIncrement = False
         dc.Unique = False
         dc.DefaultValue = 0
         dtButtons.Columns.Add(dc)

         dc = New DataColumn("Label", System.Type.GetType("System.String"))
         dc.AllowDBNull = False
         dc.AutoIncrement = False
         dc.Unique = False
         dc.DefaultValue = ""
         dtButtons.Columns.Add(dc)

         dc = New DataColumn("Message", System.Type.GetType("System.String"))
         dc.AllowDBNull = False
         dc.AutoIncrement = False
         dc.Unique = False
         dc.DefaultValue = ""
         dtButtons.Columns.Add(dc)

         ' Seeds button 0 of the Default profile; the other eleven slots have no row and come back
         ' blank from GetProfile.
         dtButtons.Rows.Add("Default", 0, "{MYCALL}", "{MYCALL}")

         dtButtons.AcceptChanges()

         Dim ds As New DataSet
         '==========================================================================================
         ds.DataSetName = "MorseKeyer_Profiles"
         ds.Tables.Add(dtProfiles)
         ds.Tables.Add(dtButtons)
         ds.AcceptChanges()

         ' The folder must exist before SaveXMLdata writes the file into it.
         If Not My.Computer.FileSystem.DirectoryExists(MyDataPath) Then
            My.Computer.FileSystem.CreateDirectory(MyDataPath)
         End If
         Return SaveXMLdata(strProfilesFile, ds, ErrMsg)

      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  CreateProfilesFile -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function
   ''' <summary>
   ''' Removes every Profiles and Buttons row whose ProfileName matches, commits, and writes the
   ''' file. A name with no rows still leads to a save, and the save result is returned.
   ''' </summary>
   Friend Function DeleteProfile(ByVal strProfile As String, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         Dim i As Integer
         ' Single quotes are doubled for the Select filter, so "O'Neil" becomes the filter
         ' ProfileName = 'O''Neil'.
         Dim drProfiles() As DataRow = dsProfiles.Tables("Profiles").Select("ProfileName = '" & Replace(strProfile, "'", "''") & "'")
         If drProfiles.Length > 0 Then
            For i = 0 To drProfiles.Length - 1
               drProfiles(i).Delete()
            Next i
         End If
         Dim drButtons() As DataRow = dsProfiles.Tables("Buttons").Select("ProfileName = '" & Replace(strProfile, "'", "''") & "'")
         If drButtons.Length > 0 Then
            For i = 0 To drButtons.Length - 1
               drButtons(i).Delete()
            Next i
         End If
         ' AcceptChanges turns the deleted rows into permanent removals before the DataSet is
         ' written.
         dsProfiles.AcceptChanges()
         Return SaveXMLdata(strProfilesFile, dsProfiles, ErrMsg)
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  DeleteProfile -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function
   ''' <summary>
   ''' Fills Profile from dsProfiles when exactly one Profiles row has the given name; zero or
   ''' several matches fail. Button rows are placed into Messages by their ButtonNr. On any failure
   ''' Profile is reset to blank values and ErrMsg holds the reason.
   ''' </summary>
   Friend Function GetProfile(ByVal ProfileName As String, ByRef Profile As strucProfile, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         Dim tb As DataTable = dsProfiles.Tables("Profiles")
         Dim dr() As DataRow = tb.Select("ProfileName = '" & Replace(ProfileName, "'", "''") & "'")
         Select Case dr.Length
            Case 0
               Throw New System.ApplicationException("No profile found with name '" & ProfileName & "'!")
            Case 1
               ' Initializing first gives the default speed of 20 when the DefaultSpeed column is
               ' absent, and blank slots for buttons with no row.
               Profile.Initialize()
               For Each dc As Object In tb.Columns
                  Select Case dc.ColumnName
                     Case "ProfileName"
                        Profile.Name = CStr(dr(0)("ProfileName"))
                     Case "DefaultSpeed"
                        Profile.Speed = CInt(dr(0)("DefaultSpeed"))
                  End Select
               Next dc
               ' Buttons are found by the name read back from the table, with quotes doubled as in
               ' the profile lookup.
               Dim drButtons() As DataRow = dsProfiles.Tables("Buttons").Select("ProfileName = '" & Replace(Profile.Name, "'", "''") & "'")
               If drButtons.Length > 0 Then
                  Dim bNr As Byte
                  For i As Integer = 0 To drButtons.Length - 1
                     ' ButtonNr is used directly as the Messages index, so only values 0 to 11
                     ' fit; any other value raises an exception that ends in the Catch below.
                     bNr = CByte(drButtons(i)("ButtonNr"))
                     Profile.Messages(bNr).ButtonNr = bNr
                     Profile.Messages(bNr).ButtonLabel = CStr(drButtons(i)("Label"))
                     Profile.Messages(bNr).Message = CStr(drButtons(i)("Message"))
                  Next i
               End If
            Case Else
               Throw New System.ApplicationException("Multiple profiles found with name '" & ProfileName & "'!")
         End Select
         Return True
      Catch ex As System.Exception
         ' Resetting here means a caller never keeps a half-filled profile after a failure.
         Profile.Initialize()
         ErrMsg = "FUNCTION:  GetProfile -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function
   ''' <summary>
   ''' Returns all profile names of the given DataSet in ascending order. An empty table sets
   ''' strProfiles to Nothing but still returns True; on an exception it is Nothing and the result
   ''' is False.
   ''' </summary>
   Friend Function GetProfileList(ByVal ds As DataSet, ByRef strProfiles() As String, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         ' An empty filter selects every row; the second argument sorts the rows by ProfileName.
         Dim dr() As DataRow = ds.Tables("Profiles").Select("", "ProfileName")
         Select Case dr.Length
            Case 0
               strProfiles = Nothing
            Case Else
               ReDim strProfiles(dr.Length - 1)
               For i As Integer = 0 To dr.Length - 1
                  strProfiles(i) = CStr(dr(i)("ProfileName"))
               Next i
         End Select
         Return True
      Catch ex As System.Exception
         strProfiles = Nothing
         ErrMsg = "FUNCTION:  GetProfileList -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function
   ''' <summary>
   ''' Maps F1 to F12 onto button indexes 0 to 11 and returns True for them; any other key gives
   ''' False and NO_MESSAGE. The result is set by assigning to the function name.
   ''' </summary>
   Friend Function IsFunctionKey(ByVal e As System.Windows.Forms.KeyEventArgs, Optional ByRef Nr As Short = 0, Optional ByRef IsShift As Boolean = False, Optional ByRef IsCtrl As Boolean = False, Optional ByRef IsAlt As Boolean = False) As Boolean
      With e
         Select Case .KeyCode
            Case Keys.F1
               IsFunctionKey = True
               Nr = 0
            Case Keys.F2
               IsFunctionKey = True
               Nr = 1
            Case Keys.F3
               IsFunctionKey = True
               Nr = 2
            Case Keys.F4
               IsFunctionKey = True
               Nr = 3
            Case Keys.F5
               IsFunctionKey = True
               Nr = 4
            Case Keys.F6
               IsFunctionKey = True
               Nr = 5
            Case Keys.F7
               IsFunctionKey = True
               Nr = 6
            Case Keys.F8
               IsFunctionKey = True
               Nr = 7
            Case Keys.F9
               IsFunctionKey = True
               Nr = 8
            Case Keys.F10
               IsFunctionKey = True
               Nr = 9
            Case Keys.F11
               IsFunctionKey = True
               Nr = 10
            Case Keys.F12
               IsFunctionKey = True
               Nr = 11
            Case Else
               IsFunctionKey = False
               Nr = NO_MESSAGE
         End Select
         ' Modifier states are reported only for function keys, so callers never see Shift, Ctrl
         ' or Alt set for other keys.
         If IsFunctionKey Then
            IsShift = .Shift
            IsCtrl = .Control
            IsAlt = .Alt
         Else
            IsShift = False
            IsCtrl = False
            IsAlt = False
         End If
      End With
   End Function
   ''' <summary>
   ''' Accepts "COM" followed by one or two digits in any letter case, for example "com3" or
   ''' "COM12"; "COM123" and names with spaces are rejected. # in Like matches a single digit.
   ''' </summary>
   Friend Function IsValidPortName(ByVal PortName As String) As Boolean
      Return UCase(PortName) Like "COM#" Or UCase(PortName) Like "COM##"
   End Function
   ''' <summary>
   ''' Loading runs in a fixed order: read the XML file, check and repair the Profiles columns, then
   ''' build the sorted name list. The first failing step stops the rest and its message is wrapped
   ''' into ErrMsg.
   ''' </summary>
   Friend Function LoadProfiles(ByVal strFile As String, ByRef ds As DataSet, ByRef strProfiles() As String, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         If Not LoadXMLdata(strFile, ds, Nothing, ErrMsg) Then
            Throw New System.ApplicationException(ErrMsg)
         End If
         If Not CheckProfilesTableStructure(ds, ErrMsg) Then
            Throw New System.ApplicationException(ErrMsg)
         End If
         Return GetProfileList(ds, strProfiles, ErrMsg)
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  LoadProfiles -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function
   ''' <summary>
   ''' True once ProfileList holds at least one name; GetProfileList leaves it Nothing for an empty
   ''' table or an error.
   ''' </summary>
   Friend Function ProfilesOkay() As Boolean
      Return Not IsNothing(ProfileList)
   End Function
   ''' <summary>
   ''' Saves a profile by replacing it: all existing rows for its name are removed, then one
   ''' Profiles row and twelve Buttons rows are added and the file is written. DeleteProfile already
   ''' writes the file once, so an exception after it leaves the profile deleted on disk.
   ''' </summary>
   Friend Function SaveProfile(ByVal Profile As strucProfile, ByRef ds As DataSet, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         ' DeleteProfile works on dsProfiles, while the new rows below go into ds.
         If Not DeleteProfile(Profile.Name, ErrMsg) Then
            Throw New System.ApplicationException(ErrMsg)
         End If
         Dim dr As DataRow = ds.Tables("Profiles").NewRow
         dr("ProfileName") = Profile.Name
         dr("DefaultSpeed") = Profile.Speed
         ds.Tables("Profiles").Rows.Add(dr)
         ' All twelve slots are written, blank ones included, each with its own ButtonNr from the
         ' structure.
         For i As Integer = 0 To NR_BUTTONS - 1
            dr = dsProfiles.Tables("Buttons").NewRow
            dr("ProfileName") = Profile.Name
            dr("ButtonNr") = Profile.Messages(i).ButtonNr
            dr("Label") = Profile.Messages(i).ButtonLabel
            dr("Message") = Profile.Messages(i).Message
            ds.Tables("Buttons").Rows.Add(dr)
         Next i
         ds.AcceptChanges()
         Return SaveXMLdata(strProfilesFile, ds, ErrMsg)
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  SaveProfile -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function
#End Region   'DAT -- Profile, Profiles

#Region "Data -- Arrays, Strings, ..."
   ''' <summary>
   ''' Returns a new array with the characters of strNew added as bytes, for example {1, 2} with
   ''' "AB" gives {1, 2, 65, 66}. Each byte is the Asc code of its character, so a character whose
   ''' code is above 255 overflows the Byte conversion.
   ''' </summary>
   Friend Function AppendToArray(ByVal byteInput() As Byte, ByVal strNew As String) As Byte()
      Dim iSize As Integer = byteInput.Length
      Dim iAdded As Integer = strNew.Length
      ' ReDim Preserve makes a new, larger array for the local parameter; the caller's own
      ' variable is unchanged, so the returned array must be used.
      ReDim Preserve byteInput(iSize + iAdded - 1)
      For i As Integer = 1 To iAdded
         byteInput(iSize + i - 1) = Asc(Mid(strNew, i, 1))
      Next i
      Return byteInput
   End Function
   ''' <summary>
   ''' Same as the string overload but copies the bytes as they are; an empty byteNew returns an
   ''' array equal to byteInput.
   ''' </summary>
   Friend Function AppendToArray(ByVal byteInput() As Byte, ByVal byteNew() As Byte) As Byte()
      Dim iSize As Integer = byteInput.Length
      Dim iAdded As Integer = byteNew.Length
      ReDim Preserve byteInput(iSize + iAdded - 1)
      For i As Integer = 0 To iAdded - 1
         byteInput(iSize + i) = byteNew(i)
      Next i
      Return byteInput
   End Function
   ''' <summary>
   ''' Reads a point from either Point.ToString text such as "{X=10,Y=20}" or plain "10,20" by
   ''' removing brackets, braces, X, Y and equals signs and splitting on the comma. Text without a
   ''' comma raises an index exception.
   ''' </summary>
   Friend Function StringToPoint(ByVal strPoint As String) As Point
      Dim strTmp As String = strPoint
      strTmp = Replace(strTmp, "(", "")
      strTmp = Replace(strTmp, ")", "")
      strTmp = Replace(strTmp, "{", "")
      strTmp = Replace(strTmp, "}", "")
      strTmp = Replace(strTmp, "X", "")
      strTmp = Replace(strTmp, "Y", "")
      strTmp = Replace(strTmp, "=", "")
      Dim s() As String = Split(strTmp, ",")
      ' Val turns non-numeric parts into 0, so "{X=,Y=5}" gives the point (0,5).
      Return New Point(Val(s(0)), Val(s(1)))
   End Function
   ''' <summary>
   ''' Gives each backslash plus the two characters after it a light blue background, for example
   ''' "CQ \AR K" marks "\AR". With no backslash in the text the loop body never runs, so no
   ''' background is changed.
   ''' </summary>
   Friend Sub HighlightProsigns(ByRef rtb As RichTextBox)
      Dim oldStart As Integer = rtb.SelectionStart
      Dim oldLength As Integer = rtb.SelectionLength
      Dim SlashPos As Integer
      Dim StartPos As Integer = 1
      While InStr(StartPos, rtb.Text, "\") > 0
         SlashPos = InStr(StartPos, rtb.Text, "\")
         ' InStr positions start at 1 while SelectionStart starts at 0, hence the subtraction; a
         ' backslash at position 4 selects from index 3.
         rtb.SelectionStart = SlashPos - 1
         rtb.SelectionLength = 3
         rtb.SelectionBackColor = System.Drawing.Color.LightBlue
         ' Everything after the current prosign is reset to the normal background before the next
         ' search. A highlight left behind from earlier text is therefore cleared unless a later
         ' pass marks it again. StartPos moves on by 3 each time, so the loop always ends.
         StartPos = SlashPos + 3
         rtb.SelectionStart = StartPos - 1
         rtb.SelectionLength = rtb.Text.Length
         rtb.SelectionBackColor = rtb.BackColor
      End While
      ' The caret and selection the user had are put back, then the form is redrawn to show the
      ' new colours.
      rtb.SelectionStart = oldStart
      rtb.SelectionLength = oldLength
      rtb.FindForm.Refresh()
   End Sub
#End Region   'DAT -- ARRAYS, STRINGS, ...

End Module
