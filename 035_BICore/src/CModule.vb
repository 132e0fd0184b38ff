''' <summary>
''' Holds one module's text resources in keyed collections and returns them with their placeholders
''' filled. GetLabel, GetMessage and AskYesNoQuestion each look up an entry by key and pass its
''' Value through StringSubstitutions, which puts in the system name and fills the numbered
''' placeholders. The collections must be filled before any lookup. GetMessage and AskYesNoQuestion
''' index them directly, so an unknown key raises from the Collection. GetLabel checks membership
''' first and falls back to a "MISSING RESOURCE" text.
''' </summary>
Friend Class CModule

    Public Name As String
    Public ID As Integer
    Public TType As String
    Public ErrOffset As Integer
    Public Errors As Collection
    Public Messages As Collection
    Public YesNoQuestions As Collection
    Public Labels As Collection

    Public Function AskYesNoQuestion(ByVal Key As String, Optional ByVal Substitutions As Object = Nothing, Optional ByVal Title As String = "") As MsgBoxResult
        Dim strMsg As String
        Dim lngStyle As MsgBoxStyle
        Dim strTitle As String
        Dim strHCF As String
        Dim lngStartCol As Integer

        If Title = "" Then Title = gstrSystemName

        ' The stored question text goes to GResourceManager as its third argument, along with the
        ' "PROMPT" section and the key; a key not in YesNoQuestions fails in the Item call before
        ' the manager is reached.
        strMsg = GResourceManager("PROMPT", Key, CStr(YesNoQuestions.Item(Key).Value))
        strMsg = StringSubstitutions(strMsg, Substitutions)
        lngStyle = MsgBoxStyle.YesNo Or MsgBoxStyle.Information
        strTitle = Title
        strHCF = ""
        lngStartCol = 0

        ' The result is the button the user pressed, returned as a MsgBoxResult.
        AskYesNoQuestion = MsgBox(strMsg, lngStyle, strTitle, strHCF, lngStartCol)
    End Function

    Public Function GetLabel(ByVal Key As String, Optional ByVal Substitutions As Object = Nothing) As String
        Dim l As CLabel
        Dim strCaption As String
        Dim lngPos As Integer
        If IsInCollection(Labels, Key) Then
            l = Labels.Item(Key)
            ' This key is returned exactly as stored, so any "%n" or system-name text in it is
            ' left unreplaced.
            If Key = "POWERE_BY_ALC" Then
                GetLabel = l.Value
            Else
                GetLabel = StringSubstitutions(l.Value, Substitutions)
            End If
        Else
            GetLabel = StringSubstitutions("MISSING RESOURCE : " & Key, Substitutions)
            ' Execution breaks into the debugger only when RunningInIDE reports true; otherwise
            ' the fallback text is returned.
            If RunningInIDE() Then Stop
        End If

    End Function

    ''' <summary>
    ''' GetLabel with the substitutions given one by one.
    ''' </summary>
    Public Function GetLabel(ByVal Key As String, ByVal Substitution1 As Object, ByVal Substitution2 As Object, ByVal ParamArray MoreSubstitutions() As Object) As String
        ' For example, GetLabel("K", a, b, c) builds {a, b, c} and calls the single-Object
        ' overload, so a fills %1, b fills %2 and c fills %3.
        Dim vntSubs As New List(Of Object) From {Substitution1, Substitution2}
        vntSubs.AddRange(MoreSubstitutions)
        Return GetLabel(Key, vntSubs.ToArray())
    End Function

    Public Function GetMessage(ByVal Key As String, Optional ByVal Substitutions As Object = Nothing) As String
        Dim m As Object
        ' There is no membership check here, so a missing key raises from the Collection instead
        ' of falling back as GetLabel does.
        m = Messages.Item(Key)
        GetMessage = StringSubstitutions(m.Value, Substitutions)
    End Function

    ''' <summary>
    ''' Replaces "Evdavia" with the system name, then fills %1, %2 and so on in array order. For
    ''' example, "%1 of %2" with {3, 10} gives "3 of 10".
    ''' </summary>
    Private Function StringSubstitutions(ByRef Msg As String, ByRef Substitutions As Object)
        Dim i As Integer
        Dim lngStart As Integer
        Dim lngEnd As Integer
        Dim j As Integer
        Dim strMsg As String
        Dim lngSub As Integer

        strMsg = Msg

        If gstrSystemName <> "Evdavia" Then
            strMsg = Replace(strMsg, "Evdavia", gstrSystemName)
        End If

        lngSub = 1

        If Not IsNothing(Substitutions) Then
            ' A single value is wrapped so that it fills %1. Because the parameter is ByRef, the
            ' wrapped array replaces the variable that was passed in.
            If Not IsArray(Substitutions) Then Substitutions = New Object() {Substitutions}
            lngStart = LBound(Substitutions)
            lngEnd = UBound(Substitutions)
            For j = lngEnd To lngStart Step -1
                ' The counter starts at 1 whatever the array's lower bound is, and higher numbers
                ' are filled first so %1 does not match inside %10. Null values become
                ' empty text.
                lngSub = j - lngStart + 1
                strMsg = Replace(strMsg, "%" & lngSub, MapNull(Substitutions(j), ""))
            Next
        End If

        StringSubstitutions = strMsg
    End Function

End Class
