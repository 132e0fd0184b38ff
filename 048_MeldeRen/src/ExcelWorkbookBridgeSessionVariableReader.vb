' Reads session variables from an Excel workbook during construction. The constructor calls
' ReadSessionVariables, which joins the text of a chain of defined names and decodes it with
' Unscramble, which is built on the two digit-stream helpers. ParseCommandLine then splits the
' result into switch/value pairs, and the first J value goes to ParseIntegrationVariablesTenant.
' That method appends one BridgeSessionVariable per name=value entry to the shared list, which
' SessionVariables exposes and which is not refilled after construction.
Imports Microsoft.Office.Interop

Class ExcelWorkbookBridgeSessionVariableReader

#Region " Class Level Variable Declarations "
    REM '=========================================================================
    REM '
    REM ' 04/03/09 GB1888.  Add support for commandline escape.  Processing is now
    REM '    shared between multiple areas in OCX by addition of global function.
    REM '
    REM '    436 09/21/07 FB13534 - Comments added to module, Moved Commandline Parsing routine to Global 
    REM '       New Commandline Parsing Routine Processing Command Line Parameters
    REM '    *New* Class to hold IntegrationVariables
    REM '
    REM '=========================================================================

    Dim mlstSessionVariables As New List(Of BridgeSessionVariable)

    ''' <summary>
    ''' Lets a -P value run past switch delimiters: ParseCommandLine extends a P value beyond the
    ''' last occurrence of this text.
    ''' </summary>
    Private Const CMD_LINE_PARAM_DELIM_NEW As String = "[_]"
    ''' <summary>
    ''' Stands for a literal dash inside the J value, because a bare dash would start a new switch.
    ''' </summary>
    Private Const CMD_LINE_DASH_SUBSTITUTION As String = "[__]"

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns the list field itself, so callers share, and can change, the reader's entries.
    ''' </summary>
    ReadOnly Property SessionVariables() As List(Of BridgeSessionVariable)
        Get
            Return mlstSessionVariables
        End Get
    End Property
#End Region

#Region " New New Code"
#Region " IsIn "
    REM - Data Checking
    Private Overloads Function IsIn(ByRef DataArray As Object, ByVal value As Object) As Boolean
        ' Scans the array from its lower to its upper bound and returns True at the first element
        ' equal to value. It returns False when DataArray is Nothing or nothing matches.
        Dim A As Integer
        Dim RetVal As Boolean = False
        If Not DataArray Is Nothing Then
            For A = LBound(DataArray) To UBound(DataArray)
                If DataArray(A) = value Then RetVal = True : Exit For
            Next A
        End If
        IsIn = RetVal
    End Function
#End Region
#Region "Unscramble"
    ''' <summary>
    ''' Reverses the digit encoding. The key becomes its own digit string, and one key digit is
    ''' subtracted from each lngStep-digit group of Word, cycling through the key digits, before the
    ''' groups are turned back into characters. Example in 3-digit mode: group 068 with key digit 3
    ''' gives 65, padded to 065, which ASCStreamStringToString maps to A.
    ''' </summary>
    Private Function Unscramble(ByVal Word As String, _
                        ByVal ScrambleKey As String) As String

        Dim lngN As Long
        Dim lngM As Long
        Dim Count As Long
        Dim strResult As Object
        Dim strTemp As String
        Dim lngStep As Long
        Dim UseUnicode As Boolean = False
        Dim Keys As Object

        ' The eight-character UNICODE: prefix selects 5-digit groups and is removed before
        ' decoding.
        If Word Like "UNICODE:*" Then UseUnicode = True : Word = Mid(Word, 9)

        If UseUnicode Then lngStep = 5 Else lngStep = 3
        ScrambleKey = StringToASCStreamString(ScrambleKey, UseUnicode)

        ' Keys is used from index 1. Element 0 stays empty, and lngM wraps from UBound back to 1.
        ReDim Keys(Len(ScrambleKey))
        For Count = 1 To Len(ScrambleKey)
            Keys(Count) = Mid$(ScrambleKey, Count, 1)
        Next Count

        strResult = CreateObject("ADODB.Stream")
        strResult.Open()

        lngM = 1
        ' Runs once per digit group of Word.
        For lngN = 1 To Len(Word) / lngStep
            If lngM > UBound(Keys) Then
                lngM = 1
            End If

            If UseUnicode Then
                ' A subtraction can give fewer digits than the group width, so the result is
                ' left-padded with zeros and cut back to lngStep digits.
                strResult.WriteText(Microsoft.VisualBasic.Right$("00000" & (CInt(Mid$(Word, 1 + (lngN - 1) * lngStep, lngStep)) - Keys(lngM)), lngStep))
            Else
                strResult.WriteText(Microsoft.VisualBasic.Right$("000" & (CInt(Mid$(Word, 1 + (lngN - 1) * lngStep, lngStep)) - Keys(lngM)), lngStep))
            End If

            lngM = lngM + 1
        Next lngN
        ' Rewinds the stream so that ReadText returns everything written, not just what follows
        ' the write position.
        strResult.Position = 0
        strTemp = strResult.ReadText
        Unscramble = ASCStreamStringToString(strTemp, UseUnicode)
    End Function
#End Region
#Region "StringToASCSTream"
    ''' <summary>
    ''' Encodes each character as its code in fixed-width decimal: 3 digits from Asc, or 5 from AscW
    ''' when UseUnicode is set. So AB becomes 065066, and A becomes 00065 in Unicode mode. The fixed
    ''' width lets the decoders split the string by position.
    ''' </summary>
    Private Function StringToASCStreamString(ByVal DataString As String, _
                                            Optional ByVal UseUnicode As Boolean = False) As String


        Dim lngN As Long
        Dim strResult As New ADODB.Stream
        strResult.Open()

        For lngN = 1 To Len(DataString)
            If UseUnicode Then
                If AscW(Mid$(DataString, lngN, 1)) > 65000 Then
                    Stop
                End If
                strResult.WriteText(Microsoft.VisualBasic.Right$("00000" & CStr(AscW(Mid$(DataString, lngN, 1))), 5), ADODB.StreamWriteEnum.adWriteChar)
            Else
                strResult.WriteText(Microsoft.VisualBasic.Right$("000" & CStr(Asc(Mid$(DataString, lngN, 1))), 3), ADODB.StreamWriteEnum.adWriteChar)
            End If
        Next lngN
        strResult.Position = 0
        StringToASCStreamString = strResult.ReadText
    End Function
#End Region
#Region "ASCStreamStringToString "
    ''' <summary>
    ''' Decodes 3-digit groups by passing each group to Chr, so 065066 becomes AB. The loop counter
    ''' is a Short, so the number of groups must fit that type.
    ''' </summary>
    Private Function ASCStreamStringToString(ByVal DataString As String, _
                                            Optional ByVal UseUnicode As Boolean = False) As String

        Dim lngN As Short
        Dim strResult As New ADODB.Stream
        strResult.Open()
        For lngN = 1 To Len(DataString) / 3
            strResult.WriteText(Chr(Mid$(DataString, 1 + (lngN - 1) * 3, 3)), ADODB.StreamWriteEnum.adWriteChar)
        Next lngN
        strResult.Position = 0

        '   Return Value
        ASCStreamStringToString = strResult.ReadText

    End Function
#End Region
#Region " DoesNameExist "
    ''' <summary>
    ''' Reads the name's Value under On Error Resume Next. A missing name raises an error, which
    ''' leaves Err.Number nonzero and the result False. With ThrowError set, a missing name raises a
    ''' new error instead.
    ''' </summary>
    Private Function DoesNameExist(ByVal NAME As String, _
                           ByRef TheBook As Excel.Workbook, _
                           Optional ByVal ThrowError As Boolean = False) As Boolean

        On Error Resume Next

        Err.Clear()
        Dim Temp As String = TheBook.Names.Item(NAME).Value
        If Err.Number = 0 Then

            DoesNameExist = True

        Else

            DoesNameExist = False
            If ThrowError Then

                On Error GoTo 0
                Err.Raise(vbObjectError, "", "The named range [" & NAME & "] already exists.")
            End If

        End If

    End Function
#End Region

#Region " ParseCommandLine "
    REM '=====================================================================
    REM '
    REM ' 436 09/20/2007 FB13534.
    REM '   * This function has been added to deal with allowing multiple 
    REM '     commandlines in cells.  Needed to be able to call Publisher 
    REM '     with a dozen or more parameters
    REM '   * Each commandLine is composed of name/value pairs of strings 
    REM '     separated by a switch character (default to "-").
    REM '   * Once ParseCommandLine has been called, it will return with
    REM '     an array that looks like this...
    REM '
    REM ' 492 03/03/09 FB20032 - CommandLine Includes Loops of QQ
    REM '
    REM '=====================================================================
    Private Function ParseCommandLine(ByVal data As String, Optional ByVal SwitchDelimeter As String = "-") As Object

        ' Builds a 2 x n array: result(0, i) holds the letter after each delimiter and result(1,
        ' i) its trimmed value. Example: for -Afoo -Bbar, the first K is 7 minus one, so Mid(data,
        ' 3, 4) gives "foo " before trimming; the pairs are A/foo and B/bar. Returns Nothing when
        ' data holds no delimiter.
        Dim result As Object = Nothing
        Dim n As Integer
        Dim K As Integer

        n = InStr(data, SwitchDelimeter)
        Do While n > 0

            K = InStr(n + 1, data, SwitchDelimeter)
            ' For the last switch the value runs to the end of data; otherwise K stops just before
            ' the next delimiter.
            If K < 1 Then
                K = Len(data)
            Else
                K = K - 1
            End If
            If IsArray(result) Then
                ' ReDim Preserve can only grow the last dimension, so entries are indexed by the
                ' second one.
                ReDim Preserve result(1, UBound(result, 2) + 1)
            Else
                ReDim result(1, 0)
            End If
            result(0, UBound(result, 2)) = Mid(data, n + 1, 1)
            ' A P or p value may contain dashes. K is pushed past the last [_] marker found from K
            ' onward, then on to the next delimiter, and stepped back one unless it reached the
            ' end of data.
            If UCase(result(0, UBound(result, 2))) = "P" Then
                While InStr(K, data, CMD_LINE_PARAM_DELIM_NEW)
                    K = K + 1
                End While
                While Mid(data, K, 1) <> SwitchDelimeter And K < Len(data)
                    K = K + 1
                End While
                If K <> Len(data) Then K = K - 1
            End If
            ' The length K - n - 1 skips the delimiter and the switch letter. The next search
            ' starts at K.
            result(1, UBound(result, 2)) = Trim(Mid(data, n + 2, K - n - 1))
            n = InStr(K, data, SwitchDelimeter)

            'Peek ahead... if /R is going to be, Then save Full String into R.
            If result(0, UBound(result, 2)) = "R" Then
                ' For an uppercase R switch, a leading QU or Q is removed from the value. QU is
                ' checked first so that both letters go.
                If Left(result(1, UBound(result, 2)), 2) = "QU" Then
                    result(1, UBound(result, 2)) = Mid(result(1, UBound(result, 2)), 3)
                ElseIf Left(result(1, UBound(result, 2)), 1) = "Q" Then
                    result(1, UBound(result, 2)) = Mid(result(1, UBound(result, 2)), 2)
                End If
            End If

        Loop

        ParseCommandLine = result

    End Function
#End Region

#Region " ParseIntegerVariables "
    Private Sub ParseIntegrationVariablesTenant(ByVal strVariableList As String)

        Dim avarNameValuePair, avarVariables As Object
        Dim lngN As Long
        Dim strName As String
        Dim strValue As String

        If strVariableList > "" And Left$(strVariableList, 1) = "{" And Right$(strVariableList, 1) = "}" Then

            strVariableList = Mid(strVariableList, 2)
            strVariableList = Left(strVariableList, Len(strVariableList) - 1)
            avarVariables = Split(strVariableList, "}{")

            For lngN = LBound(avarVariables) To UBound(avarVariables)

                ' Splitting into at most two parts keeps any later = signs in the value. An entry
                ' with no = yields one part and is skipped.
                avarNameValuePair = Split(avarVariables(lngN), "=", 2)

                If IsArray(avarNameValuePair) Then
                    If LBound(avarNameValuePair) = 0 And UBound(avarNameValuePair) = 1 Then

                        Dim blnIsPublic As Boolean
                        strName = avarNameValuePair(0)
                        ' The public flag depends on _public appearing anywhere in the name. Both
                        ' the _public and _private markers are then stripped.
                        If InStr(strName, "_public") Then

                            blnIsPublic = True
                        Else

                            blnIsPublic = False
                        End If
                        strName = Replace(strName, "_public", "")
                        strName = Replace(strName, "_private", "")

                        strValue = avarNameValuePair(1)

                        ' Wraps the name in @ on both sides, adding only the side that is missing.
                        If Left$(strName, 1) <> "@" Then strName = "@" & strName
                        If Right$(strName, 1) <> "@" Then strName = strName & "@"

                        mlstSessionVariables.Add(New BridgeSessionVariable(strName, strValue, blnIsPublic))
                    End If
                End If

            Next
        End If

    End Sub
#End Region

#Region " Read Session Variables "
    ''' <summary>
    ''' Builds the encoded command from ENG_BI_EXEC_CMD_ARGS, then ENG_BI_EXEC_CMD_ARGS_2, _3 and so
    ''' on. It stops at the first missing name, so a gap in the numbering ends the chain.
    ''' </summary>
    Private Sub ReadSessionVariables(ByVal workbookToReadFrom As Excel.Workbook)

        Dim strCommand As String = ""
        Dim strUnscrambledCommand As String
        Dim N As Integer = 2
        Dim C As Integer
        Dim ValName As String = "ENG_BI_EXEC_CMD_ARGS"
        While DoesNameExist(ValName, workbookToReadFrom)
            ' Each value comes back as formula text such as ="..."; removing =" and every
            ' remaining quote leaves the raw text, which is appended in order.
            strCommand = strCommand & Replace(Replace(workbookToReadFrom.Names.Item(ValName).Value, "=""", ""), """", "")
            ValName = "ENG_BI_EXEC_CMD_ARGS_" & N
            N = N + 1
        End While

        ' When no name in the chain exists, nothing is decoded or parsed and the list stays empty.
        If strCommand <> vbNullString Then
            strUnscrambledCommand = Unscramble(strCommand, "")

            Dim arrNameValuePairs As Object

            arrNameValuePairs = ParseCommandLine(strUnscrambledCommand)
            For C = LBound(arrNameValuePairs, 2) To UBound(arrNameValuePairs, 2)

                ' Only the first J switch is used: its variables are added and the method returns,
                ' so any later J switch is ignored.
                If arrNameValuePairs(0, C) = "J" Then
                    ' Turns each [__] back into a dash before the variables are split.
                    Dim strVariableList As String = Replace(arrNameValuePairs(1, C), CMD_LINE_DASH_SUBSTITUTION, "-")
                    ParseIntegrationVariablesTenant(strVariableList)
                    Exit Sub
                End If
            Next C

        End If
    End Sub
#End Region

#End Region

#Region " New "
    ''' <summary>
    ''' The workbook is read only here. SessionVariables is complete when New returns and is never
    ''' re-read.
    ''' </summary>
    Public Sub New(ByVal workbookToReadFrom As Excel.Workbook)
        MyBase.New()
        ReadSessionVariables(workbookToReadFrom)

    End Sub
#End Region
End Class
