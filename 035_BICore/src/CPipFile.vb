''' <summary>
''' Writes a report run request to a file and reads it back. Persist joins the connection string, a
''' "REP:" report ID line and any command-line switches, scrambles that text with a key, and writes
''' the key on the first line followed by the scrambled text. DePersist splits the same layout to
''' restore the connection, report ID and switches. Both methods work through the shared fields, and
''' PipeFile must be set before either is called.
''' </summary>
Friend Class CPipFile

  Private mstrConn As String
  Private mstrRunCmd As String
  Private mstrScrambleKey As String
  Private mstrPipFile As String
  Private mlngRepID As Integer
  Private mstrCmdLine As String

  Public Property ConnectionString() As String
    Get
      ConnectionString = mstrConn
    End Get
    Set(ByVal Value As String)
      mstrConn = Value
    End Set
  End Property

  Public Property PipeFile() As String
    Get
      PipeFile = mstrPipFile
    End Get
    Set(ByVal Value As String)
      ' Strips one leading and one trailing double quote, so a quoted path loses its outer quotes
      ' while any inner quotes stay.
      If Left(Value, 1) = """" Then
        Value = Mid(Value, 2)
      End If
      If Right(Value, 1) = """" Then
        Value = Left(Value, Len(Value) - 1)
      End If

      mstrPipFile = Value
    End Set
  End Property

  Public Property ReportID() As Integer
    Get
      ReportID = mlngRepID
    End Get
    Set(ByVal Value As Integer)
      mlngRepID = Value
    End Set
  End Property

  Public ReadOnly Property CommandLineArgs() As String
    Get
      CommandLineArgs = mstrCmdLine
    End Get
  End Property


  Public Sub Persist()

    Dim strPipedData As String

    ' A key is made only when none is held, so a key already loaded by DePersist is reused.
    If mstrScrambleKey = "" Then mstrScrambleKey = GetGUID()
    If mstrConn = "" Then mstrConn = modIxsaNixAdmin.SVDConn("")
    mstrRunCmd = "REP:" & mlngRepID

    strPipedData = mstrConn & vbNewLine & mstrRunCmd

    mstrCmdLine = modPastel.GetPastelPartnerCmd
    mstrCmdLine = mstrCmdLine & modPastel.GetAutoConnectCmd
    mstrCmdLine = mstrCmdLine & modPastel.GetEvolutionCmd
    mstrCmdLine = mstrCmdLine & modPastel.GetSecurityCmd
    mstrCmdLine = mstrCmdLine & modPastel.GetVIPPayrollCmd
    mstrCmdLine = mstrCmdLine & modPastel.GetRowMaskCmd
    mstrCmdLine = mstrCmdLine & modPastel.GetTenantCmd(False)

    ' The switches line is appended only when non-empty, which is how DePersist tells whether a
    ' third line exists.
    If Len(mstrCmdLine) > 0 Then
      strPipedData = strPipedData & vbNewLine & mstrCmdLine
    End If
    strPipedData = mstrScrambleKey & vbNewLine & Scramble(strPipedData, mstrScrambleKey, False) & vbNewLine

    SaveStringAsFile(strPipedData, mstrPipFile, False)

  End Sub

  Public Sub DePersist()

    Dim strScrambled As String, strTempInt As String

    DoesFileExist(mstrPipFile, True)

    strScrambled = GetFileAsString(mstrPipFile)

    ' The key is everything before the first line break.
    mstrScrambleKey = Left(strScrambled, InStr(strScrambled, vbNewLine) - 1)

    strTempInt = Trim(Mid(strScrambled, InStr(strScrambled, vbNewLine) + 2))
    strTempInt = Left(strTempInt, Len(strTempInt) - 2) ' remove vbNewLine terminator.
    strTempInt = Unscramble(strTempInt, mstrScrambleKey)

    mstrConn = Left(strTempInt, InStr(strTempInt, vbNewLine) - 1)
    mstrConn = Replace(mstrConn, "@@SVD_PASSWORD@@", "SVD_PASSWORD_PLACEHOLDER")

    strTempInt = Mid(strTempInt, InStr(strTempInt, vbNewLine) + 2)
    mstrRunCmd = strTempInt

    Dim indexCmd As Integer, indexCrLf As Integer

    indexCrLf = InStr(strTempInt, vbNewLine)

    ' Points just past "REP:", so for "REP:12" with its line break at position 7, the ID is read
    ' from position 5 for 2 characters, giving 12.
    indexCmd = InStr(mstrRunCmd, "REP:") + 4

    If indexCrLf > 0 Then
      mlngRepID = CInt(Mid(mstrRunCmd, indexCmd, indexCrLf - indexCmd))
      mstrCmdLine = Mid(strTempInt, indexCrLf + 2)
      SetCommandLineGlobals(mstrCmdLine)
    Else
      mlngRepID = CInt(Mid(mstrRunCmd, indexCmd))
    End If

  End Sub
End Class
