''' <summary>
''' The program's own library: program information, XML data files, timing, logging, exit and the
''' small helpers the forms and modMorseKeyerEL share.
''' </summary>
Module modLibrary

   Friend MyName As String
   Friend MyVersion As String
   Friend MyCopyright As String
   ''' <summary>
   ''' The program's own folder, ending with the path separator.
   ''' </summary>
   Friend MyDataPath As String
   Friend ExitInProgress As Boolean = False

   Friend Const b00000000 As Byte = &H0
   Friend Const b00000111 As Byte = &H7

   ''' <summary>
   ''' Takes name, version, copyright and data folder from the program's own assembly. The version
   ''' shows VersionFields of its fields, so 2 gives "1.0".
   ''' </summary>
   Friend Sub InitializeProgramInfo(ByVal VersionFields As Integer)
      With New ApplicationServices.AssemblyInfo(GetType(modLibrary).Assembly)
         MyName = .AssemblyName
         MyVersion = .Version.ToString(VersionFields)
         MyCopyright = .Copyright
         MyDataPath = .DirectoryPath & IO.Path.DirectorySeparatorChar
      End With
   End Sub

   ''' <summary>
   ''' Reads a DataSet from an XML file; a schema written into the file keeps column types and
   ''' unique columns.
   ''' </summary>
   Friend Function LoadXMLdata(ByVal strFile As String, ByRef ds As DataSet, ByVal ReadMode As XmlReadMode, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         ds = New DataSet
         ds.ReadXml(strFile, ReadMode)
         Return True
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  LoadXMLdata -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function

   Friend Function SaveXMLdata(ByVal strFile As String, ByVal ds As DataSet, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         ds.WriteXml(strFile, XmlWriteMode.WriteSchema)
         Return True
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  SaveXMLdata -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function

   Private Function FindRow(ByVal ds As DataSet, ByVal strTable As String, ByVal strKeyColumn As String, ByVal strKey As String) As DataRow
      For Each dr As DataRow In ds.Tables(strTable).Rows
         If CStr(dr(strKeyColumn)) = strKey Then Return dr
      Next dr
      Return Nothing
   End Function

   ''' <summary>
   ''' Value of the row whose key column holds strKey. With no such row the default is given, or,
   ''' where no default is passed, False is returned.
   ''' </summary>
   Friend Function GetDataSetValue(ByVal ds As DataSet, ByVal strTable As String, ByVal strKeyColumn As String, ByVal strKey As String, ByVal strValueColumn As String, ByRef strValue As String, ByVal strDefault As String, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         Dim dr As DataRow = FindRow(ds, strTable, strKeyColumn, strKey)
         If dr IsNot Nothing Then
            strValue = CStr(dr(strValueColumn))
         ElseIf strDefault IsNot Nothing Then
            strValue = strDefault
         Else
            Throw New System.ApplicationException("No '" & strKey & "' row in table '" & strTable & "'!")
         End If
         Return True
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  GetDataSetValue -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Sets the value of the row whose key column holds strKey, adding the row when there is none.
   ''' </summary>
   Friend Function SetDataSetValue(ByVal ds As DataSet, ByVal strTable As String, ByVal strKeyColumn As String, ByVal strKey As String, ByVal strValueColumn As String, ByVal strValue As String, Optional ByRef ErrMsg As String = "") As Boolean
      Try
         Dim dr As DataRow = FindRow(ds, strTable, strKeyColumn, strKey)
         If dr Is Nothing Then
            dr = ds.Tables(strTable).NewRow
            dr(strKeyColumn) = strKey
            ds.Tables(strTable).Rows.Add(dr)
         End If
         dr(strValueColumn) = strValue
         ds.AcceptChanges()
         Return True
      Catch ex As System.Exception
         ErrMsg = "FUNCTION:  SetDataSetValue -- " & ex.Message & vbNewLine
         Return False
      End Try
   End Function

   ''' <summary>
   ''' Waits the given number of seconds, handling window messages meanwhile when DoEvents is set.
   ''' </summary>
   Friend Sub TimeDelay(ByVal Seconds As Double, ByVal DoEvents As Boolean)
      Dim sw As Stopwatch = Stopwatch.StartNew
      Do While sw.Elapsed.TotalSeconds < Seconds
         If DoEvents Then Application.DoEvents()
         Threading.Thread.Sleep(10)
      Loop
   End Sub

   Friend Sub LogException(ByVal ex As System.Exception, ByVal IncludeStackTrace As Boolean)
      Try
         Dim strEntry As String = Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & ex.GetType.Name & ":  " & ex.Message & vbNewLine
         If IncludeStackTrace Then strEntry &= ex.StackTrace & vbNewLine
         IO.File.AppendAllText(MyDataPath & MyName & ".log", strEntry)
      Catch
      End Try
   End Sub

   ' The C library's _exit: ends the process without running finalizers.
   Private Declare Sub ExitProcessNow Lib "libc" Alias "_exit" (ByVal Status As Integer)

   ''' <summary>
   ''' Ends the program here and now; it does not return. On Mono, End runs the forms' finalizers
   ''' after the display is gone and they fail, so there the process ends at once.
   ''' </summary>
   Friend Sub ExitProgram(ByVal ShowDonationScreen As Boolean)
      ExitInProgress = True
      If ShowDonationScreen Then DisplayDonationScreen(False, False)
      If Type.GetType("Mono.Runtime") IsNot Nothing Then ExitProcessNow(0)
      End
   End Sub

   ''' <summary>
   ''' Shows the donation screen. At start-up it closes itself after a few seconds when AutoClose
   ''' is set.
   ''' </summary>
   Friend Sub DisplayDonationScreen(ByVal IsStartUp As Boolean, ByVal AutoClose As Boolean)
      frmAboutWithDonations.AutoClose = IsStartUp And AutoClose
      frmAboutWithDonations.ShowDialog()
      frmAboutWithDonations.Dispose()
   End Sub

   ''' <summary>
   ''' Fills the Morse code lookup table: letters, figures, punctuation and the prosigns typed as a
   ''' backslash and two letters.
   ''' </summary>
   Friend Sub InitASCII()
      Dim Table() As String = {"A .-", "B -...", "C -.-.", "D -..", "E .", "F ..-.", "G --.", "H ....", "I ..", "J .---", "K -.-", "L .-..", "M --",
                               "N -.", "O ---", "P .--.", "Q --.-", "R .-.", "S ...", "T -", "U ..-", "V ...-", "W .--", "X -..-", "Y -.--", "Z --..",
                               "0 -----", "1 .----", "2 ..---", "3 ...--", "4 ....-", "5 .....", "6 -....", "7 --...", "8 ---..", "9 ----.",
                               ". .-.-.-", ", --..--", "? ..--..", "/ -..-.", "= -...-", "\AR .-.-.", "\SK ...-.-", "\BT -...-", "\KN -.--."}
      ReDim MorseCode(Table.Length - 1)
      For i As Integer = 0 To Table.Length - 1
         Dim s() As String = Split(Table(i), " ")
         MorseCode(i).Character = s(0)
         MorseCode(i).Prosign = If(s(0).StartsWith("\"), Mid(s(0), 2), "")
         MorseCode(i).Code = s(1)
      Next i
   End Sub

End Module

''' <summary>
''' Tool strip spinner: a NumericUpDown hosted in the tool strip.
''' </summary>
Public Class ToolStripNumericUpDown
   Inherits ToolStripControlHost

   Public Event ValueChanged As EventHandler

   Public Sub New()
      MyBase.New(New NumericUpDown)
   End Sub

   Public Overrides Function GetPreferredSize(ByVal constrainingSize As Size) As Size
      ' Wide enough for two digits beside the arrows.
      Return New Size(45, MyBase.GetPreferredSize(constrainingSize).Height)
   End Function

   Private ReadOnly Property Spinner() As NumericUpDown
      Get
         Return CType(Control, NumericUpDown)
      End Get
   End Property

   Public Property Minimum() As Decimal
      Get
         Return Spinner.Minimum
      End Get
      Set(ByVal value As Decimal)
         Spinner.Minimum = value
      End Set
   End Property

   Public Property Maximum() As Decimal
      Get
         Return Spinner.Maximum
      End Get
      Set(ByVal value As Decimal)
         Spinner.Maximum = value
      End Set
   End Property

   Public Property Value() As Decimal
      Get
         Return Spinner.Value
      End Get
      Set(ByVal value As Decimal)
         Spinner.Value = value
      End Set
   End Property

   Protected Overrides Sub OnSubscribeControlEvents(ByVal c As Control)
      MyBase.OnSubscribeControlEvents(c)
      AddHandler Spinner.ValueChanged, AddressOf Spinner_ValueChanged
   End Sub

   Protected Overrides Sub OnUnsubscribeControlEvents(ByVal c As Control)
      MyBase.OnUnsubscribeControlEvents(c)
      RemoveHandler Spinner.ValueChanged, AddressOf Spinner_ValueChanged
   End Sub

   Private Sub Spinner_ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
      RaiseEvent ValueChanged(Me, e)
   End Sub
End Class
