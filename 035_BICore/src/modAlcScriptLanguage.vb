Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Module modAlcScriptLanguage

    ''' <summary>
    ''' Colours every match of sFindString with the OLE (BGR) colour lColor and returns the number
    ''' of matches. The caller's selection is restored afterwards.
    ''' </summary>
    Private Function HighlightWords(ByRef rtb As RichTextBox, ByRef sFindString As String, ByRef lColor As Integer) As Short
        Dim nLoc As Integer
        Dim nSaveSS As Integer
        Dim nSaveSL As Integer
        Dim nFindLen As Integer

        Dim nCount As Short

        'This plugin will highlight
        'words in the rich text box.
        'sFindString is the string to search
        'for. lColor is the BGR long which is
        'the text color.

        'get the current settings so they
        'can be restored
        nSaveSS = rtb.SelectionStart
        nSaveSL = rtb.SelectionLength

        'get the length of sFindString
        nFindLen = Len(sFindString)

        'check for the first string
        nLoc = rtb.Find(sFindString, 0, RichTextBoxFinds.NoHighlight)

        While nLoc >= 0
            'set the new start location
            rtb.SelectionStart = nLoc
            rtb.SelectionLength = nFindLen
            rtb.SelectionColor = System.Drawing.ColorTranslator.FromOle(lColor)

            'find the next string
            nLoc = rtb.Find(sFindString, nLoc + nFindLen, RichTextBoxFinds.NoHighlight)

            'add to the counter
            nCount = nCount + 1
        End While

        'restore the rich text
        rtb.SelectionStart = nSaveSS
        rtb.SelectionLength = nSaveSL

        Return nCount ' count occurrences
    End Function


    Public Function RemoveScriptComments(ByVal Script As String)
        Dim intIndex As Integer
        Dim strLeft As String
        Dim intIndex2 As Integer
        Dim intIndex3 As Integer
        Dim intUnclosedLine As Integer

        intIndex = InStr(Script, "/*")

        If intIndex > 0 Then

            intIndex2 = InStr(intIndex + 1, Script, "*/")
            ' The search starts one character past the opener, so the opener itself is never found
            ' again.
            intIndex3 = InStr(intIndex + 1, Script, "/*")

            If intIndex2 <= 0 Then
                Err.Raise(vbObjectError, "", "Missing close Comment */")
            Else
                If intIndex3 < intIndex2 And intIndex3 > 0 Then
                    intUnclosedLine = CharCount(Left(Script, intIndex), vbCrLf, False) + 1
                    Err.Raise(vbObjectError, "", "Unclosed comment marker ""*/"" for comment opened on line " & intUnclosedLine)

                Else
                    strLeft = Left(Script, intIndex - 1) & Mid(Script, intIndex2 + 2)
                    RemoveScriptComments = RemoveScriptComments(strLeft)
                End If
            End If

        Else
            RemoveScriptComments = Script
        End If
    End Function

    ''' <summary>
    ''' Counts occurrences of Chars, overlapping ones included, since the window moves one character
    ''' at a time. For example, "aaa" with "aa" gives 2. The comparison is case-insensitive by
    ''' default. An empty OrigString, or a Chars longer than OrigString, gives 0.
    ''' </summary>
    Public Function CharCount(ByRef OrigString As String, ByRef Chars As String, Optional ByRef CaseSensitive As Boolean = False) As Integer

        Dim intOrigStringLen As Integer
        Dim intCharLen As Integer
        Dim intLoopSize As Integer
        Dim intLoopIndex As Integer
        Dim strMidMatch As String
        Dim intCount As Integer

        Select Case OrigString
            Case ""
                'nothing to do

            Case Else
                intOrigStringLen = Len(OrigString)
                intCharLen = Len(Chars)
                intLoopSize = intOrigStringLen - intCharLen + 1

                For intLoopIndex = 1 To intLoopSize
                    strMidMatch = Mid(OrigString, intLoopIndex, intCharLen)

                    If StrComp(strMidMatch, Chars, CByte(IIf(CaseSensitive, CompareMethod.Binary, CompareMethod.Text))) = 0 Then
                        intCount = intCount + 1
                    End If
                Next

        End Select

        CharCount = intCount

    End Function

End Module
