Imports System.IO.Ports
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The module's rules: setup file, commands, port settings, profiles and helpers.
''' </summary>
Public Class ModuleTests
    Implements IDisposable

    Private ReadOnly Folder As String

    ''' <summary>
    ''' xUnit creates an instance per test, so each test gets a fresh folder and freshly loaded
    ''' module data. Module globals are shared, which is why the assembly turns off parallel tests.
    ''' </summary>
    Public Sub New()
        ' A data folder of its own: the shipped setup file and a new profiles file.
        Folder = IO.Path.Combine(IO.Path.GetTempPath(), "mketest" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        MyDataPath = Folder & IO.Path.DirectorySeparatorChar
        SetupFileName = MyDataPath & "MorseKeyerEL.xml"
        IO.File.Copy(IO.Path.Combine(KeyerFixture.RepositoryRoot(), "src", "MorseKeyerEL.xml"), SetupFileName)
        Assert.True(LoadXMLdata(SetupFileName, dsSetup, Nothing))
        strProfilesFile = MyDataPath & "Profiles.xml"
        ' A new profiles file must be created and then load with its profile list.
        Assert.True(CreateProfilesFile())
        Assert.True(LoadProfiles(strProfilesFile, dsProfiles, ProfileList))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(Folder, True)
    End Sub

    <Fact>
    Public Sub SetupParametersAreSavedAndMissingOnesTakeTheirDefault()
        Assert.Equal("None", InputPort)
        Assert.Equal(1, RepeatDelay)
        Assert.False(RepeatOn)
        Assert.Equal(New Point(0, 0), OptionsWindowPosition)
        ' Assigning these writes through to the setup file: after reloading from disk they still
        ' read 33 and (12,-5), negative Y included.
        CWspeed = 33
        MainWindowPosition = New Point(12, -5)
        Assert.True(LoadXMLdata(SetupFileName, dsSetup, Nothing))
        Assert.Equal(33, CWspeed)
        Assert.Equal(New Point(12, -5), MainWindowPosition)
        ' A parameter with no row and no default is an error.
        Dim strValue As String = "", strError As String = ""
        ' With no row and Nothing as the default, the lookup returns False and names the missing
        ' parameter in strError.
        Assert.False(GetDataSetValue(dsSetup, "Setup", "ParameterName", "NoSuchParameter", "ParameterValue", strValue, Nothing, strError))
        Assert.Contains("NoSuchParameter", strError)
    End Sub

    <Fact>
    Public Sub CommandsAreReadAsHexBytes()
        ' Command bytes are read from the Commands table as hex text, one or more bytes each.
        Assert.Equal(New Byte() {0, 2}, WinKeyer_HostOpen)
        Assert.Equal(New Byte() {0, &HA}, WinKeyer_SetWK1)
        Assert.Equal(New Byte() {&HF}, WinKeyer_LoadDefaults)
        Assert.Equal(New Byte() {&H1B}, WinKeyer_MergeLetters)
        Assert.Equal(New Byte() {&H15}, WinKeyer_RequestWinkeyerStatus)
        Dim dr() As DataRow = dsSetup.Tables("Commands").Select("CommandName = 'ClearBuffer'")
        ' Without its row a command yields an empty array.
        dsSetup.Tables("Commands").Rows.Remove(dr(0))
        Assert.Empty(WinKeyer_ClearBuffer)
    End Sub

    <Fact>
    Public Sub PortSettingsRoundTripAsText()
        ' Port settings are text of the form baud,parity,data bits,stop bits, with parity and stop
        ' bits as enum names. Converting back gives the same text.
        Dim info As strucCOMportInfo = COMportInfoFromString("9600,Even,7,OnePointFive")
        Assert.Equal(9600, info.Baud)
        Assert.Equal(Parity.Even, info.Parity)
        Assert.Equal(7, info.DataBits)
        Assert.Equal(StopBits.OnePointFive, info.StopBits)
        Assert.Equal("9600,Even,7,OnePointFive", COMportInfoToString(info))
        Assert.Equal(StopBits.Two, WinKeyerPortInfo.StopBits)
        ' An unknown parity name falls back to Parity.None rather than failing.
        Assert.Equal(Parity.None, COMportInfoFromString("1200,Bogus,8,One").Parity)
    End Sub

    <Fact>
    Public Sub NewProfilesFileHoldsTheDefaultProfile()
        Assert.Equal(New String() {"Default"}, ProfileList)
        Dim profile As strucProfile
        Assert.True(GetProfile("Default", profile))
        Assert.Equal(20, profile.Speed)
        Assert.Equal("{MYCALL}", profile.Messages(0).Message)
        ' Messages are zero-based, so index 11 is F12, which Default leaves empty.
        Assert.Equal("", profile.Messages(11).Message)
    End Sub

    <Fact>
    Public Sub ProfilesAreSavedListedAndDeleted()
        Dim profile As strucProfile
        profile.Initialize()
        ' The apostrophe in the name tests that row filters built from the name still work.
        profile.Name = "Contest's"
        profile.Speed = 28
        profile.Messages(0).ButtonLabel = "CQ"
        profile.Messages(0).Message = "CQ TEST {MYCALL}"
        profile.Messages(11).Message = "73 \SK"
        Assert.True(SaveProfile(profile, dsProfiles))
        ' Saving the same profile twice must not add a second copy: the list below still holds it
        ' once.
        Assert.True(SaveProfile(profile, dsProfiles))
        Assert.True(LoadProfiles(strProfilesFile, dsProfiles, ProfileList))
        Assert.Equal(New String() {"Contest's", "Default"}, ProfileList)
        Dim loaded As strucProfile
        Assert.True(GetProfile("Contest's", loaded))
        Assert.Equal(28, loaded.Speed)
        Assert.Equal("CQ", loaded.Messages(0).ButtonLabel)
        Assert.Equal("73 \SK", loaded.Messages(11).Message)
        Assert.True(DeleteProfile("Contest's"))
        Assert.True(LoadProfiles(strProfilesFile, dsProfiles, ProfileList))
        Assert.Equal(New String() {"Default"}, ProfileList)
    End Sub

    <Fact>
    Public Sub GetProfileFailsOnAMissingNameAndABadButtonNumber()
        Dim profile As strucProfile
        Dim strError As String = ""
        Assert.False(GetProfile("Nobody", profile, strError))
        Assert.Contains("No profile found", strError)
        Assert.Equal("", profile.Name)
        ' Button number 12 is outside the profile's buttons, so GetProfile fails. The Messages
        ' array still has NR_BUTTONS entries.
        dsProfiles.Tables("Buttons").Rows.Add("Default", 12, "X", "X")
        Assert.False(GetProfile("Default", profile, strError))
        Assert.Equal(NR_BUTTONS, profile.Messages.Length)
    End Sub

    <Fact>
    Public Sub OldProfilesFileGetsItsDefaultSpeedColumn()
        ' Dropping the column gives a file like an older one. Loading must add DefaultSpeed back,
        ' giving Default its speed of 20.
        dsProfiles.Tables("Profiles").Columns.Remove("DefaultSpeed")
        Assert.True(SaveXMLdata(strProfilesFile, dsProfiles))
        Assert.True(LoadProfiles(strProfilesFile, dsProfiles, ProfileList))
        Dim profile As strucProfile
        Assert.True(GetProfile("Default", profile))
        Assert.Equal(20, profile.Speed)
    End Sub

    <Fact>
    Public Sub HelpersReadPointsKeysPortNamesAndArrays()
        ' Both Point.ToString text such as "{X=12,Y=-5}" and plain "0,0" are read.
        Assert.Equal(New Point(12, -5), StringToPoint("{X=12,Y=-5}"))
        Assert.Equal(New Point(0, 0), StringToPoint("0,0"))
        Dim nr As Short, isAlt As Boolean
        ' F12 maps to message 11 with the Alt flag set. A non-function key returns False, sets
        ' NO_MESSAGE and clears isAlt.
        Assert.True(IsFunctionKey(New KeyEventArgs(Keys.F12 Or Keys.Alt), nr, False, False, isAlt))
        Assert.Equal(11S, nr)
        Assert.True(isAlt)
        Assert.False(IsFunctionKey(New KeyEventArgs(Keys.A Or Keys.Alt), nr, False, False, isAlt))
        Assert.Equal(NO_MESSAGE, nr)
        Assert.False(isAlt)
        ' Port names are checked case-insensitively; COM12 passes but COM100 and "None" fail.
        Assert.True(IsValidPortName("com3"))
        Assert.True(IsValidPortName("COM12"))
        Assert.False(IsValidPortName("COM100"))
        Assert.False(IsValidPortName("None"))
        ' A string is appended as its character codes: "HI" adds &H48 and &H49.
        Assert.Equal(New Byte() {&HC, &H48, &H49}, AppendToArray(New Byte() {&HC}, "HI"))
        Assert.Equal(New Byte() {1, 2, 3}, AppendToArray(New Byte() {1}, New Byte() {2, 3}))
    End Sub

End Class
