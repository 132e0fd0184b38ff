' Produces syntax-coloured RTF for SQL and script text when the optional SQLParse COM component
' can be created, supplies the catalogue of script commands, and writes table-existence guard
' scripts for SQL statements. Whether the parser is available is decided on the first probe and
' kept in the module flag bDone together with the "SQLParserInstalled" entry in GSesh.
' ISParserInstalled and GetSQLRTF both rely on that probe. GetSQLRTF wraps the parser output in an
' RTF document whose colour table comes from GetRTFColorHeader through RGBforRTF and
' TranslateColor. GetEvdaviaScriptRTF then recolours command and pass-through tokens in that
' output.
Option Explicit On
Imports System.Collections.Generic
Imports VB = Microsoft.VisualBasic
Imports System.IO.Path
Imports System.Drawing
Imports Newtonsoft.Json
Imports System.IO
Imports System.Net.Mail
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Module modETL


    ''' <summary>
    ''' DARK_GREEN is an OLE colour value. 32768 is &amp;H8000, so RGBforRTF, which reads the low
    ''' byte as red, reads it as red 0, green 128, blue 0.
    ''' </summary>
    Const DARK_GREEN As Integer = 32768
    ''' <summary>
    ''' GetSQLRTF passes this to ParseSQLSyntax to choose the syntax dialect that the parser colours
    ''' for.
    ''' </summary>
    Const vbSqlServerSyntax As Short = 1
    Const vbOracleSyntax As Short = 4
    ''' <summary>
    ''' TranslateColor returns this when the API call fails. Because -1 has every bit set, RGBforRTF
    ''' turns it into red 255, green 255, blue 255.
    ''' </summary>
    Const CLR_INVALID As Short = -1

    Private Declare Function OleTranslateColor Lib "OLEPRO32.DLL" (ByVal OLE_COLOR As Integer, ByVal HPALETTE As Integer, ByRef pccolorref As Integer) As Integer

    ''' <summary>
    ''' Converts the Color to OLE form and resolves it to a COLORREF through OleTranslateColor,
    ''' which returns zero on success. Any nonzero result yields CLR_INVALID. hPal is passed on as
    ''' the palette handle, and 0 means none.
    ''' </summary>
    Private Function TranslateColor(ByVal oClr As Color, Optional ByRef hPal As Integer = 0) As Integer
        Dim lRes As Integer
        If OleTranslateColor(ColorTranslator.ToOle(oClr), hPal, lRes) Then
            Return CLR_INVALID
        Else
            TranslateColor = lRes
            Return lRes
        End If
    End Function

    ''' <summary>
    ''' Builds one RTF colour table entry from an OLE colour integer. The value is turned into a
    ''' Color, run back through TranslateColor, and the COLORREF is split into bytes: low byte red,
    ''' next byte green, third byte blue. For Color.Red the COLORREF is &amp;HFF, which gives
    ''' "\red255\green0\blue0;". The trailing semicolon ends the entry.
    ''' </summary>
    Private Function RGBforRTF(ByVal ColX As Integer) As String

        Dim c As Color = ColorTranslator.FromOle(ColX)

        Dim lColor As Integer
        Dim valb As Integer = 0
        lColor = TranslateColor(c, valb)

        ' for RTF color table, use win32 order "00bbggrr"

        RGBforRTF = "\red" & (lColor And &HFF) & "\green" & ((lColor And &HFF00) \ &H100) & "\blue" & ((lColor And &HFF0000) \ &H10000) & ";"

    End Function

    ''' <summary>
    ''' Returns a placeholder SELECT template for the data pump target, with one clause per line and
    ''' a trailing newline, for the user to overwrite.
    ''' </summary>
    Public Function GetDefaultTargetSQLForDataPump() As String
        Dim strSQL As String
        strSQL = "SELECT " & vbNewLine
        strSQL = strSQL & "[Enter Comma Seperated Target Field List Here] " & vbNewLine
        strSQL = strSQL & "FROM " & vbNewLine
        strSQL = strSQL & "  [Enter Target Table Name Here]" & vbNewLine
        GetDefaultTargetSQLForDataPump = strSQL
    End Function

    'Use this in your code to query for SQLParse availability.

    Dim bDone As Boolean

    ''' <summary>
    ''' Probes for the SQLParse COM component. On the first call (bDone False) it tries CreateObject
    ''' directly and records the result under "SQLParserInstalled" in GSesh. Later calls trust that
    ''' flag: they create a fresh instance when it is True and return Nothing otherwise, so a failed
    ''' first probe is never retried. The result is a late-bound Object.
    ''' </summary>
    Public Function GetSQLParserIfInstalled()

        On Error GoTo Errhandler
        If bDone = True Then

            If GSesh("SQLParserInstalled") = True Then
                GetSQLParserIfInstalled = CreateObject("SQLParse.vbSQLParser")
                GSesh("SQLParserInstalled") = True
            Else
                GetSQLParserIfInstalled = Nothing
                GSesh("SQLParserInstalled") = False
            End If
        Else
            GetSQLParserIfInstalled = CreateObject("SQLParse.vbSQLParser")
            GSesh("SQLParserInstalled") = True
        End If
        ' Set after either branch, so every later call takes the cached-flag path.
        bDone = True
        Exit Function


' Also reached when a later CreateObject fails while the flag is True. Clearing the flag here
' stops further attempts, and the function returns Nothing.
Errhandler:
        GSesh("SQLParserInstalled") = False
        bDone = True
        Exit Function

    End Function

    ''' <summary>
    ''' Returns the SQL unchanged when no parser is available. Otherwise it escapes RTF control
    ''' characters, has the parser colourise the text, and embeds the result in a complete RTF
    ''' document. ISParserInstalled and the call that follows each create their own parser instance.
    ''' </summary>
    Public Function GetSQLRTF(ByVal SQL As String) As String
        Dim strTemplateStart As String
        Dim SQLParserObject
        If ISParserInstalled() = False Then
            Return SQL
        End If
        SQLParserObject = GetSQLParserIfInstalled

        If SQLParserObject Is Nothing Then
            GetSQLRTF = SQL
            Exit Function
        Else
            ' Backslashes must be doubled before braces are escaped. In the reverse order, the
            ' backslash added for "{" would itself be doubled, giving "\\{", which leaves an
            ' unescaped brace and an unbalanced RTF group.
            SQL = Replace(SQL, "\", "\\")
            SQL = Replace(SQL, "{", "\{")
            SQL = Replace(SQL, "}", "\}")
            ' Font 0 (Courier New) holds the code text and font 1 (Arial) the closing paragraph.
            ' \cf1 selects the first colour table entry as the default colour, and [DATA] marks
            ' where the parser output is placed.
            strTemplateStart = "{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fnil\fprq1\fcharset0 Courier New;}{\f1\fswiss\fcharset0 Arial;}}" & GetRTFColorHeader() & "\viewkind4\uc1\pard\cf1" & "\lang1024\f0\fs20[DATA]\par " & "\f1\fs17 }"
            ' GetEvdaviaScriptRTF later searches this parser output for runs coloured \cf10, so
            ' the output must keep its colour switches intact.
            GetSQLRTF = Replace(strTemplateStart, "[DATA]", SQLParserObject.ParseSQLSyntax(SQL, vbSqlServerSyntax))
            SQLParserObject = Nothing
        End If
    End Function
    ''' <summary>
    ''' Colours a script by first highlighting it as SQL and then recolouring selected runs. Runs
    ''' coloured \cf10 (black) that spell a public command as "#NAME#", or a pass-through variable,
    ''' are switched to \cf11 (magenta). Without a parser the script is returned unchanged.
    ''' </summary>
    Public Function GetEvdaviaScriptRTF(ByVal Script As String) As String

        Dim strFinalScript As String
        Dim Comms As Collection
        Dim lngCounter As Integer
        Dim lngPassThroughLimit As Integer
        Dim strPassThrough
        If ISParserInstalled() = False Then
            Return Script
        End If

        strFinalScript = Script
        ' The pass-through list is taken from the raw script before RTF conversion, so the names
        ' match the source text rather than the escaped RTF.
        strPassThrough = GetPassThroughVariableList(strFinalScript, lngPassThroughLimit, True)

        strFinalScript = GetSQLRTF(strFinalScript)
        Comms = GetPublicEvdaviaScriptLangaugeCommands()

        ' Comms is a 1-based Collection, so the loop runs from 1 to Count. For "SET" the search
        ' text is "\cf10 #SET#\cf", and only the colour index changes.
        For lngCounter = 1 To Comms.Count
            strFinalScript = Replace(strFinalScript, "\cf10 #" & Comms.Item(lngCounter).Command & "#" & "\cf", "\cf11 #" & Comms.Item(lngCounter).Command & "#" & "\cf")
        Next
        For lngCounter = LBound(strPassThrough) To UBound(strPassThrough)
            ' Empty entries are skipped because Left with a length of -1 would raise an error.
            If CStr(strPassThrough(lngCounter)) = "" Then GoTo NextPT
            ' For an entry "@VAR@", Left gives "@VAR". The search text is then "\cf10 @VAR\cf
            ' \cf10 @\cf", meaning "@VAR" and the closing "@" sit in two separate black runs. It
            ' is replaced by the single magenta run "\cf11 @VAR@\cf".
            strFinalScript = Replace(strFinalScript, "\cf10 " & Microsoft.VisualBasic.Left(strPassThrough(lngCounter), Len(strPassThrough(lngCounter)) - 1) & "\cf \cf10 @\cf", "\cf11 " & strPassThrough(lngCounter) & "\cf")
NextPT:
        Next

        GetEvdaviaScriptRTF = strFinalScript

    End Function

    ''' <summary>
    ''' Wraps the five descriptive values in a CEvdaviaScriptSommand and returns it as a late-bound
    ''' Object. Params is an Object array of parameter labels, or Nothing for commands that take no
    ''' arguments.
    ''' </summary>
    Private Function GetEvdaviaScriptCommand(ByVal Name As String, ByVal Syntax As String, ByVal Params As Object, ByVal Description As String, ByVal Example As String)
        Dim aws As New CEvdaviaScriptSommand
        With aws
            .Command = Name
            .Syntax = Syntax
            .Parameters = Params
            .Description = Description
            .Example = Example
        End With 'aws
        GetEvdaviaScriptCommand = aws
        aws = Nothing
    End Function
    ''' <summary>
    ''' Each Syntax uses %1 and %2 as argument slots and ends with "&gt;&gt;", the same terminator
    ''' written by BuildTableExistenceCheckScript. The Collection is 1-based, as the loop in
    ''' GetEvdaviaScriptRTF expects.
    ''' </summary>
    Public Function GetPublicEvdaviaScriptLangaugeCommands() As Collection
        Dim Result As Collection
        Result = New Collection
        With Result
            ' The order of Add calls fixes each command's index in the Collection. Each Command
            ' text becomes the "#NAME#" pattern that GetEvdaviaScriptRTF recolours.
            .Add(GetEvdaviaScriptCommand("SET", "#SET# %1=%2" & vbNewLine & ">>", New Object() {"VariableName", "Value or SQL to return Value"}, "Sets a variable to a value to value from a SQL statement", "#SET# @VAR@=100"))
            .Add(GetEvdaviaScriptCommand("MSG", "#MSG# %1" & vbNewLine & ">>", New Object() {"Message to Display"}, "Displays a specified message on the screen", "#MSG# Test Message."))
            .Add(GetEvdaviaScriptCommand("SQL", "#SQL# %1" & vbNewLine & ">>", New Object() {"SQL Statement"}, "Executes a SQL Statement against the Database", "#SQL# UPDATE prices SET prices.special = 100 FROM prices"))
            ' THEN reuses the IF syntax with no parameters of its own, since it only appears
            ' inside an IF.
            .Add(GetEvdaviaScriptCommand("IF", "#IF# {%1}={%2} #THEN#" & vbNewLine & "  /*Command to execute here */" & vbNewLine & ">>", New Object() {"Condition1", "Condition2"}, "Executes a command if evaluation Condition returns true", "#IF# {@VAR@}={5} #THEN#"))
            .Add(GetEvdaviaScriptCommand("THEN", "#IF# {%1}={%2} #THEN#" & vbNewLine & "  /*Command to execute here */" & vbNewLine & ">>", Nothing, "Used after the conditions in an IF statement", "#IF# {@VAR@}={5} #THEN#"))
            .Add(GetEvdaviaScriptCommand("GOTO", "#GOTO# LAB_%1" & vbNewLine & ">>", New Object() {"Defined Label to Go To"}, "Forces Execution to resume at a specified Label (defined using #LABEL#)", "#GOTO# LABEL_1"))
            .Add(GetEvdaviaScriptCommand("LABEL", ":LAB_%1" & vbNewLine & ">>", New Object() {"Label Name"}, "A Label to be used in conjunction with GOTO command", ":LAB_1"))

            ' These conditional checks compare a built-in test against {1}.
            ' BuildTableExistenceCheckScript writes the same TABLE_EXISTS form but compares
            ' against {0}.
            .Add(GetEvdaviaScriptCommand("IF {FILE_EXISTS}", "#IF# {FILE_EXISTS %1}={1} #THEN#" & vbNewLine & "  /*Command to execute here */" & vbNewLine & ">>", New Object() {"File Path"}, "Executes a command if a named file exists", "#IF# {FILE_EXISTS C:\temp\test.txt}={1} #THEN#"))
            .Add(GetEvdaviaScriptCommand("IF {TABLE_EXISTS}", "#IF# {TABLE_EXISTS %1}={1} #THEN#" & vbNewLine & "  /*Command to execute here */" & vbNewLine & ">>", New Object() {"Table Name"}, "Executes a command if a named table exists in the database", "#IF# {TABLE_EXISTS ChartOfAccounts}={1} #THEN#"))
            .Add(GetEvdaviaScriptCommand("IF {VIEW_EXISTS}", "#IF# {VIEW_EXISTS %1}={1} #THEN#" & vbNewLine & "  /*Command to execute here */" & vbNewLine & ">>", New Object() {"View Name"}, "Executes a command if a named view exists in the database", "#IF# {VIEW_EXISTS vw_chart_of_accounts}={1} #THEN#"))
            .Add(GetEvdaviaScriptCommand("IF {INDEX_EXISTS}", "#IF# {INDEX_EXISTS %1}={1} #THEN#" & vbNewLine & "  /*Command to execute here */" & vbNewLine & ">>", New Object() {"Index Name"}, "Executes a command if a named index exists in the database", "#IF# {INDEX_EXISTS ChartOfAccounts.ix_account}={1} #THEN#"))

            .Add(GetEvdaviaScriptCommand("ERR", "#ERR# %1" & vbNewLine & ">>", New Object() {"Error String"}, "Raises an exeption", "#ERR# File cannot be found"))
            .Add(GetEvdaviaScriptCommand("END", "#END#" & vbNewLine & ">>", Nothing, "Terminates Execution", "#END#"))

            .Add(GetEvdaviaScriptCommand("ON_ERROR_BREAK", "#ON_ERROR_BREAK#" & vbNewLine & ">>", Nothing, "Switches Error Trapping On", "#ON_ERROR_BREAK#"))
            .Add(GetEvdaviaScriptCommand("ON_ERROR_CONTINUE", "#ON_ERROR_CONTINUE#" & vbNewLine & ">>", Nothing, "Switches Error Trapping Off", "#ON_ERROR_CONTINUE#"))

            .Add(GetEvdaviaScriptCommand("SHELL", "#SHELL# %1" & vbNewLine & ">>", New Object() {"Executable Path"}, "Shells an exteranal program", "#SHELL# C:\TEMP\MYPROG.EXE"))
            .Add(GetEvdaviaScriptCommand("SHELL_WAIT", "#SHELL_WAIT# %1" & vbNewLine & ">>", New Object() {"Executable Path"}, "Shells and waits for completion of an exteranal program", "#SHELL_WAIT# C:\TEMP\MYPROG.EXE"))
            .Add(GetEvdaviaScriptCommand("FILECOPY", "#FILECOPY# %1 %2" & vbNewLine & ">>", New Object() {"Source File", "Target File"}, "Copies a file to a specified location", "#FILECOPY# C:\TEMP\MYFILE.TXT C:\TEMP\MYFILE2.TXT"))
            .Add(GetEvdaviaScriptCommand("REP_RUN", "#REP_RUN# %1" & vbNewLine & ">>", New Object() {"Report ID"}, "Shells the specified Report", "#REP_RUN# 5"))
            .Add(GetEvdaviaScriptCommand("REP_RUN_WAIT", "#REP_RUN_WAIT# %1" & vbNewLine & ">>", New Object() {"Report ID"}, "Shells and waits for completion of the specified Report", "#REP_RUN_WAIT# 5"))
            .Add(GetEvdaviaScriptCommand("ETL_RUN", "#ETL_RUN# %1" & vbNewLine & ">>", New Object() {"ETL ID"}, "Shells the specified ETL", "#ETL_RUN# 5"))
            .Add(GetEvdaviaScriptCommand("ETL_RUN_WAIT", "#ETL_RUN_WAIT# %1" & vbNewLine & ">>", New Object() {"ETL ID"}, "Shells and waits for completion of the specified ETL", "#ETL_RUN_WAIT# 5"))
            .Add(GetEvdaviaScriptCommand("PROCESS_EXIT", "#PROCESS_EXIT# %1" & vbNewLine & ">>", New Object() {"Process Exit Code"}, "Terminates execution and returns the specified exit code", "#PROCESS_EXIT# 5"))

            .Add(GetEvdaviaScriptCommand("REP_IMPORT", "#REP_IMPORT# %1" & vbNewLine & ">>", New Object() {"Report Import File"}, "Imports a specified report", "#REP_IMPORT# C:\temp\myreport.al_"))
            .Add(GetEvdaviaScriptCommand("REP_IMPORT_WITH_CHECK", "#REP_IMPORT_WITH_CHECK# %1" & vbNewLine & ">>", New Object() {"Report Import File"}, "Imports a specified report if a report with the same name does not exist in the report repository", "#REP_IMPORT_WITH_CHECK# C:\temp\myreport.al_"))
            .Add(GetEvdaviaScriptCommand("SET MB_QUERY", "#SET# %1=MB_QUERY(%2)" & vbNewLine & ">>", New Object() {"VariableName", "Metabase SQL query to return a single Value"}, "Sets a variable to a value to value from a SQL statement executed against the Metabase", "#SET# @VAR@=MB_QUERY(SELECT COUNT(*) FROM report)"))
        End With 'Result
        GetPublicEvdaviaScriptLangaugeCommands = Result
        Result = Nothing
    End Function

    ''' <summary>
    ''' Returns a flat 0-based Object array of the tokens the script language recognises. It
    ''' includes the condition keywords without hashes and the "&gt;&gt;" terminator. Some tokens,
    ''' such as "#SET#", "#SQL#" and "#COMMENT#", occur twice.
    ''' </summary>
    Public Function GetPrivateEvdaviaScriptLangaugeCommands()
        GetPrivateEvdaviaScriptLangaugeCommands = New Object() {"#IF#", "#THEN#", "FILE_EXISTS", "TABLE_EXISTS", "VIEW_EXISTS", "INDEX_EXISTS", "METABASE_VER", ">>", "#SET#", "#COMMENT#", "#LABEL#", _
        "#SQL#", "#ERROR#", "#ERR#", "#MSG#", "#DEBUG#", "#TITLE#", "#END#", "#ON_ERROR_BREAK#", "#ON_ERROR_CONTINUE#", "#CONFIRM#", _
        "#NO_CONFIRM#", "#ABORT#", "#SHELL#", "#SHELL_WAIT#", "#FILECOPY#", "#GOTO#", "#MB_QUERY#", "#PUP#", "#ALR#", "#MB_VALUE#", _
        "#REP_RUN#", "#REP_RUN_WAIT#", "#ETL_RUN#", "#ETL_RUN_WAIT#", "#REP_IMPORT#", "#REP_IMPORT_WITH_CHECK#", "#PROCESS_EXIT#", "#COMMENT#", "#ASSERT_MB_VER#", "#INFO_MESSAGE#", "#SET#", "#BEGIN_TRANS#", "#COMMIT_TRANS#", "#ROLLBACK_TRANS#", "#SQL#"}

    End Function

    Public Function GetEvdaviaScriptLangaugeCommandsExamples()
    End Function


    ''' <summary>
    ''' Builds the RTF colour table. The empty entry before the first ";" is index 0, the RTF auto
    ''' colour, so the twelve entries below are addressed as \cf1 to \cf12. This makes \cf10 black
    ''' and \cf11 magenta.
    ''' </summary>
    Private Function GetRTFColorHeader() As String
        Dim sCol As String
        sCol = "{\colortbl ;"
        ' Insert up to 12 Colors

        ' #1
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Blue))          ' Default Color
        ' #2
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Blue))          ' Keyword
        ' #3
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Blue))          ' Join Operator/Function Call
        ' #4
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Cyan))          ' Literal Values
        ' #5
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Black))         ' Punctuation/Comments
        ' #6
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Red))           ' Brackets
        ' #7
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Black))
        ' #8
        sCol = sCol & RGBforRTF(DARK_GREEN)
        ' #9
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Black))
        ' #10
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Black))
        ' #11
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Magenta))
        ' #12
        sCol = sCol & RGBforRTF(ColorTranslator.ToOle(Color.Magenta))

        ' Closes the colortbl group opened at the start.
        sCol = sCol & "}"
        GetRTFColorHeader = sCol
    End Function

    ''' <summary>
    ''' Returns True when GetSQLParserIfInstalled returns an object; the expression parses as
    ''' (SQLParser Is Nothing) = False. After a successful probe, every call creates a new COM
    ''' instance.
    ''' </summary>
    Public Function ISParserInstalled() As Boolean
        Dim SQLParser As Object
        SQLParser = GetSQLParserIfInstalled()
        ISParserInstalled = SQLParser Is Nothing = False

    End Function

    ''' <summary>
    ''' Prepares the insert-script wizard with Build, shows it modally, and returns SelectedScript
    ''' unless the user cancelled, in which case the result stays Nothing. The form is closed and
    ''' disposed on both paths.
    ''' </summary>
    Public Function GetEvdaviaScriptFromWizard() As String
        Dim Temp As New frmInsertScriptWizard
        With Temp
            .Build()
            .ShowDialog()
            If .Cancelled = False Then
                GetEvdaviaScriptFromWizard = .SelectedScript
            End If
        End With
        Temp.Close()
        Temp.Dispose()
        Temp = Nothing
    End Function

    ''' <summary>
    ''' Delegates to CAccesstoSQLTranslator to rewrite an Access-dialect ETL statement as SQL.
    ''' </summary>
    Public Function TranslateAccessETLToSQL(ByVal strSQL As String) As String

        Dim atos As New CAccesstoSQLTranslator
        TranslateAccessETLToSQL = atos.GetTranslatedStatement(strSQL)
        atos = Nothing
    End Function

    ''' <summary>
    ''' Writes one guard line per table referenced by the SQL, each raising #ERR# when that table is
    ''' missing. An optional {CUSTERR:...} tag supplies the message, with %1 standing for the table
    ''' name; otherwise a default message is used. Returns Nothing when no entry qualifies.
    ''' </summary>
    Public Function BuildTableExistenceCheckScript(ByVal SQL As String) As String

        Dim intCount As Integer
        Dim strResult As String
        Dim varTemp
        Dim strTempSQL As String
        strTempSQL = Trim(SQL)
        Dim tagStart As Integer
        Dim tagEnd As Integer
        Dim strCustErr As String
        tagStart = InStr(strTempSQL, "{CUSTERR:")
        ' When the tag is absent, tagStart is 0, so this search starts at position 1 and may still
        ' find a brace. The test below therefore checks that both positions are positive.
        tagEnd = InStr(tagStart + 1, strTempSQL, "}")

        If tagStart > 0 And tagEnd > 0 Then
            ' For "{CUSTERR:Missing %1}SELECT * FROM t", tagStart = 1, so the text starts at 10 and the
            ' message is "Missing %1".
            strCustErr = Mid(strTempSQL, tagStart + Len("{CUSTERR:"), tagEnd - (tagStart + Len("{CUSTERR:")))
            ' Only the text after the tag's closing brace is parsed, so anything before the tag is
            ' dropped. Without a tag, the untrimmed original SQL is parsed instead.
            SQL = Mid(strTempSQL, tagEnd + 1)
        Else
            strCustErr = "The table %1 does not exist and is referenced in the SQL statement"
        End If

        varTemp = modSQLStatement.GetTableListFromSQLStatement(SQL)
        For intCount = LBound(varTemp) To UBound(varTemp)
            ' Blank entries, and entries beginning with "SELECT " after trimming and upper-casing,
            ' produce no guard line.
            If Trim(varTemp(intCount)) <> "" And
                Microsoft.VisualBasic.Left(UCase(Trim(varTemp(intCount))), 7) _
            <> "SELECT " Then


                ' Comparing against {0} makes the condition true when the table is absent.
                ' Continuing the tag example with a table list holding t, the line is "#IF#
                ' {TABLE_EXISTS t}={0} #THEN# #ERR# Missing t>>" plus a newline. Replace
                ' substitutes every %1 in the message.
                strResult = strResult & "#IF# {TABLE_EXISTS " & varTemp(intCount) & "}={0} #THEN# #ERR# " & Replace(strCustErr, "%1", varTemp(intCount)) & ">>" & vbNewLine

            End If
        Next intCount
        BuildTableExistenceCheckScript = strResult
    End Function


End Module
