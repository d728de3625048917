' WinKeyer stand-in: a plain stand-in for the WinKeyer CW keyer, a serial device that this machine
' does not have. It speaks the keyer's host protocol on standard input and output (socat joins
' them to a pseudo-terminal that the program opens as its COM port) and writes one line per
' command, and per stretch of keyed text, to standard error.
' Argument: the speed pot's position, 0 to 1 of its range (default 0.5).
Module WinKeyerStandIn

    ' Parameter bytes of host commands &H01 to &H1F, and their names.
    Private ReadOnly ParamCount() As Integer = {0, 1, 1, 1, 2, 3, 1, 0, 0, 1, 0, 1, 1, 1, 1, 15, 1, 1, 1, 0, 1, 0, 1, 1, 1, 1, 1, 2, 1, 1, 0, 0}
    Private ReadOnly CommandName() As String = {"Admin", "SidetoneControl", "SetSpeed", "SetWeight", "SetPTTLeadTail", "SetupSpeedPot", "SetPauseState",
        "GetSpeedPot", "Backspace", "SetPinConfig", "ClearBuffer", "KeyImmediate", "SetHSCW", "SetFarnsWPM", "SetWinkeyerMode", "LoadDefaults",
        "Set1stExt", "SetKeyComp", "SetPaddleSwitchpoint", "NullCommand", "SoftwarePaddle", "RequestWinkeyerStatus", "PointerCommand",
        "SetDitDahRatio", "PTTOnOff", "KeyBuffered", "Wait", "MergeLetters", "BufferedSpeedChange", "HCSWSpeedChange",
        "CancelBufferedSpeedChange", "BufferedNOP"}
    Private ReadOnly AdminName() As String = {"Calibrate", "Reset", "HostOpen", "HostClose", "EchoTest", "PaddleA2D", "SpeedA2D", "GetValues", "Admin8",
        "GetCal", "SetWK1", "SetWK2", "DumpEEPROM", "LoadEEPROM", "SendMessage", "LoadX1Mode", "Admin16", "Set9600", "Set1200", "Admin19",
        "SetWK3", "ReadVcc", "LoadX2Mode"}
    ''' <summary>
    ''' This revision is a fixed value, sent back on every HostOpen, whereas a real WinKeyer reports
    ''' the revision of its own firmware.
    ''' </summary>
    Private Const RevisionCode As Byte = 23

    Private ReadOnly Output As IO.Stream = Console.OpenStandardOutput()
    Private ReadOnly Buffer As New Queue(Of Byte())
    Private ReadOnly Gate As New Object
    Private Speed As Integer = 20
    Private BufferedSpeed As Integer = 0
    Private PotMinimum As Integer = 5
    Private PotRange As Integer = 30
    Private PotPosition As Double = 0.5
    Private Keying As Boolean = False
    Private Stretch As String = ""
    Private LastLine As String = ""

    Sub Main(ByVal args() As String)
        If args.Length > 0 Then PotPosition = Double.Parse(args(0), Globalization.CultureInfo.InvariantCulture)
        Dim keyer As New Thread(AddressOf KeyBuffer) With {.IsBackground = True}
        keyer.Start()
        Dim input As IO.Stream = Console.OpenStandardInput()
        Do
            Dim b As Integer = input.ReadByte()
            If b < 0 Then Exit Do
            If b >= &H20 Then
                If b < &H80 Then Enqueue(New Byte() {b})
            ElseIf b = 0 Then
                Admin(input)
            Else
                Dim item(ParamCount(b)) As Byte
                item(0) = b
                For i As Integer = 1 To ParamCount(b)
                    item(i) = Math.Max(input.ReadByte(), 0)
                Next i
                If b >= &H18 Then Enqueue(item) Else HostCommand(item)
            End If
        Loop
        Log("port closed")
    End Sub

    Private Sub Admin(ByVal input As IO.Stream)
        Dim sub1 As Integer = input.ReadByte()
        If sub1 < 0 Then Exit Sub
        Dim strName As String = If(sub1 < AdminName.Length, AdminName(sub1), "Admin" & sub1)
        Select Case sub1
            Case 2
                Send(RevisionCode)
            Case 4
                Dim b As Integer = input.ReadByte()
                strName &= " " & b
                Send(b)
            Case &HE, &HF, &H16
                strName &= " " & input.ReadByte()
        End Select
        Log(strName)
    End Sub

    Private Sub HostCommand(ByVal item() As Byte)
        Dim strLine As String = CommandName(item(0))
        For i As Integer = 1 To item.Length - 1
            strLine &= " " & item(i)
        Next i
        SyncLock Gate
            Select Case item(0)
                Case 2
                    Speed = item(1)
                Case 5
                    PotMinimum = item(1)
                    PotRange = item(2)
                Case 7
                    Send(&H80 Or PotValue())
                Case &HA
                    Buffer.Clear()
                    FlushStretch()
                Case &HF
                    Speed = item(2)
                    PotMinimum = item(7)
                    PotRange = item(8)
                Case &H15
                    Send(&HC0 Or If(Keying, &H4, 0))
            End Select
            Log(strLine)
        End SyncLock
    End Sub

    Private Function PotValue() As Integer
        Return Math.Min(CInt(Math.Round(PotPosition * PotRange)), 63)
    End Function

    Private Sub Enqueue(ByVal item() As Byte)
        SyncLock Gate
            Buffer.Enqueue(item)
            Keying = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Keys the buffer in order: one Morse unit is 1200/wpm ms and a character is taken as 10 units
    ''' (PARIS, 5 characters, is 50). Buffered commands take effect when they are reached.
    ''' </summary>
    Private Sub KeyBuffer()
        Do
            Dim item() As Byte = Nothing
            Dim wpm As Integer
            SyncLock Gate
                If Buffer.Count > 0 Then
                    item = Buffer.Dequeue()
                Else
                    FlushStretch()
                    Keying = False
                End If
                wpm = If(BufferedSpeed > 0, BufferedSpeed, If(Speed > 0, Speed, PotMinimum + PotValue()))
            End SyncLock
            If item Is Nothing Then
                Thread.Sleep(5)
                Continue Do
            End If
            Dim unitMs As Integer = 1200 \ Math.Max(wpm, 1)
            If item(0) >= &H20 Then
                SyncLock Gate
                    Stretch &= Chr(item(0))
                End SyncLock
                ' Every character, a space included, is held for the same 10 units here, whatever
                ' its Morse length, whereas a real keyer times each dit, dah and gap of the
                ' character it sends.
                Thread.Sleep(10 * unitMs)
                Continue Do
            End If
            SyncLock Gate
                FlushStretch()
                Select Case item(0)
                    Case &H1B
                        Log("MergeLetters " & Chr(item(1)) & Chr(item(2)))
                    Case &H1C
                        BufferedSpeed = item(1)
                        Log("BufferedSpeedChange " & item(1))
                    Case &H1E
                        BufferedSpeed = 0
                        Log(CommandName(item(0)))
                    Case Else
                        Log(CommandName(item(0)) & If(item.Length > 1, " " & item(1), ""))
                End Select
            End SyncLock
            Select Case item(0)
                Case &H1B
                    Thread.Sleep(20 * unitMs)
                Case &H19, &H1A
                    Thread.Sleep(1000 * item(1))
            End Select
        Loop
    End Sub

    Private Sub FlushStretch()
        If Stretch.Length > 0 Then Log("text: " & Stretch)
        Stretch = ""
    End Sub

    Private Sub Send(ByVal b As Integer)
        SyncLock Output
            Output.WriteByte(CByte(b And &HFF))
            Output.Flush()
        End SyncLock
    End Sub

    ''' <summary>
    ''' One line per command; a line the same as the one before (the status polls) is not repeated.
    ''' </summary>
    Private Sub Log(ByVal strLine As String)
        SyncLock Output
            If strLine <> LastLine Then Console.Error.WriteLine(strLine)
            LastLine = strLine
        End SyncLock
    End Sub

End Module
