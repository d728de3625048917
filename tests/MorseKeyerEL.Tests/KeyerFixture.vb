Imports System.Reflection
Imports System.Threading

''' <summary>
''' Starts the program as a user does, against the WinKeyer stand-in: COM3 (keyer) and COM4 (input
''' port) joined to pseudo-terminals in a folder of its own, a setup file with port and callsign
''' set, a "Test" profile, and the main form run on a thread of its own. The stand-in's lines are
''' read from its log.
''' </summary>
Public Class KeyerFixture
    Implements IDisposable

    Friend Form As frmMorseKeyerEL
    Friend ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "mkekeyer" & Guid.NewGuid.ToString("N"))
    Private ReadOnly LogFile As String = IO.Path.Combine(Folder, "winkeyer.log")
    Private ReadOnly Socats As New List(Of Process)
    Private UiThread As Thread

    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' A first run has no port, no callsign and no profiles file, and is not waited for.
    ''' </summary>
    Protected Sub New(ByVal FirstRun As Boolean)
        Dim root As String = RepositoryRoot()
        IO.Directory.CreateDirectory(Folder)
        ' The program's data folder is the one it runs from: a fresh setup file and profiles file.
        MyDataPath = IO.Path.GetDirectoryName(GetType(frmMorseKeyerEL).Assembly.Location) & IO.Path.DirectorySeparatorChar
        SetupFileName = MyDataPath & "MorseKeyerEL.xml"
        IO.File.Copy(IO.Path.Combine(root, "src", "MorseKeyerEL.xml"), SetupFileName, True)
        LoadXMLdata(SetupFileName, dsSetup, Nothing)
        IO.File.Delete(MyDataPath & "Profiles.xml")
        If Not FirstRun Then CreateTestProfile()
        StartProgram(IO.Path.Combine(root, "stubs", "WinKeyer", "bin", "Debug", "net10.0", "WinKeyerStandIn.dll"), FirstRun)
    End Sub

    Private Sub CreateTestProfile()
        WinKeyerPort = "COM3"
        InputPort = "COM4"
        MyCall = "X0XYZ"
        CWspeed = 60
        RepeatOn = True
        strProfilesFile = MyDataPath & "Profiles.xml"
        CreateProfilesFile()
        LoadProfiles(strProfilesFile, dsProfiles, ProfileList)
        Dim profile As strucProfile = Nothing
        profile.Initialize()
        profile.Name = "Test"
        profile.Speed = 60
        profile.Messages(0).ButtonLabel = "CALL"
        profile.Messages(0).Message = "{CALL} DE {MYCALL} {SPEED25}TNX {NAME}{SPEEDOFF} {PTTON}{WAIT1}{PTTOFF}"
        profile.Messages(1).ButtonLabel = "{CALL}"
        profile.Messages(1).Message = "{CALL}"
        profile.Messages(2).ButtonLabel = "E"
        profile.Messages(2).Message = "E"
        profile.Messages(3).ButtonLabel = "LONG"
        profile.Messages(3).Message = "PARIS PARIS PARIS PARIS PARIS PARIS"
        SaveProfile(profile, dsProfiles)
    End Sub

    Private Sub StartProgram(ByVal standIn As String, ByVal FirstRun As Boolean)
        StartSocat("pty,raw,echo=0,link=COM3 EXEC:'dotnet " & standIn & " 0.5' 2>" & LogFile)
        StartSocat("pty,raw,echo=0,link=COM4 pty,raw,echo=0,link=COM4.peer")
        Do Until IO.File.Exists(IO.Path.Combine(Folder, "COM3")) And IO.File.Exists(IO.Path.Combine(Folder, "COM4.peer"))
            Thread.Sleep(50)
        Loop
        IO.Directory.SetCurrentDirectory(Folder)

        UiThread = New Thread(Sub()
                                  Form = New frmMorseKeyerEL
                                  Application.Run(Form)
                              End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.Start()
        If Not FirstRun Then WaitFor(Function() Form IsNot Nothing AndAlso Form.IsHandleCreated AndAlso Not CBool(Run(Function() Field("IsStartUp"))), 60)
    End Sub

    Friend Shared Function RepositoryRoot() As String
        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(root, "stubs"))
            root = IO.Path.GetDirectoryName(root.TrimEnd(IO.Path.DirectorySeparatorChar))
        Loop
        Return root
    End Function

    Private Sub StartSocat(ByVal strArgs As String)
        Dim psi As New ProcessStartInfo("bash", "-c ""exec socat " & strArgs & """") With {.UseShellExecute = False, .WorkingDirectory = Folder}
        Socats.Add(Process.Start(psi))
    End Sub

    ''' <summary>
    ''' Runs code on the form's own thread and returns its result.
    ''' </summary>
    Friend Function Run(ByVal f As Func(Of Object)) As Object
        Return Form.Invoke(f)
    End Function

    Friend Sub Run(ByVal a As Action)
        Form.Invoke(a)
    End Sub

    Friend Function Field(ByVal strName As String) As Object
        Return GetType(frmMorseKeyerEL).GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    Friend Sub SetField(ByVal strName As String, ByVal value As Object)
        GetType(frmMorseKeyerEL).GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, value)
    End Sub

    ''' <summary>
    ''' Calls a member of the form by its name (methods, event handlers and property setters alike),
    ''' on the form's thread.
    ''' </summary>
    Friend Function CallForm(ByVal strName As String, ParamArray args() As Object) As Object
        Return Run(Function() GetType(frmMorseKeyerEL).InvokeMember(strName, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.InvokeMethod, Nothing, Form, args))
    End Function

    Friend Sub SetProperty(ByVal strName As String, ByVal value As Object)
        Run(Sub() GetType(frmMorseKeyerEL).GetProperty(strName, BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(Form, value))
    End Sub

    Friend Function GetProperty(ByVal strName As String) As Object
        Return Run(Function() GetType(frmMorseKeyerEL).GetProperty(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form))
    End Function

    ''' <summary>
    ''' The stand-in's lines so far.
    ''' </summary>
    Friend Function Lines() As String()
        Using r As New IO.StreamReader(New IO.FileStream(LogFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite))
            Return r.ReadToEnd.Split(New Char() {ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    ''' <summary>
    ''' Waits until the stand-in has printed the expected lines, in order, after line number From. An
    ''' expected line ending in * matches any line that starts with the rest.
    ''' </summary>
    Friend Sub WaitForLines(ByVal From As Integer, ParamArray expected() As String)
        WaitFor(Function()
                    Dim found As Integer = 0
                    Dim l() As String = Lines()
                    For i As Integer = From To l.Length - 1
                        If found < expected.Length AndAlso (l(i) = expected(found) OrElse (expected(found).EndsWith("*") AndAlso l(i).StartsWith(expected(found).TrimEnd("*"c)))) Then found += 1
                    Next i
                    Return found = expected.Length
                End Function, 20, Join(expected, " | "))
    End Sub

    Friend Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal Seconds As Integer, Optional ByVal strWhat As String = "")
        Dim sw As Stopwatch = Stopwatch.StartNew
        Do Until condition()
            If sw.Elapsed.TotalSeconds > Seconds Then Throw New TimeoutException("Not seen: " & strWhat & vbLf & "Stand-in printed:" & vbLf & Join(Lines(), vbLf))
            Thread.Sleep(50)
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Closing ends the program; ExitInProgress keeps ExitProgram from ending the test run too.
        If Form IsNot Nothing AndAlso Not Form.IsDisposed Then
            ExitInProgress = True
            Run(Sub() Form.Close())
        End If
        UiThread.Join(10000)
        For Each p As Process In Socats
            p.Kill()
        Next p
        ExitInProgress = False
    End Sub
End Class
