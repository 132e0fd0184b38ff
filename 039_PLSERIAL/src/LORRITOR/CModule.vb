Imports PLLIB

Namespace LORRITOR
Class CModule
    Public Name As String
    Public ID As Integer
    Public TType As String
    Public ErrOffset As Integer
    Public Errors As Collection
    Public Messages As Collection
    Public YesNoQuestions As Collection 'added 21-mar 2017
    Public Labels As Collection 'added 21-mar 2017

    Public Function AskYesNoQuestion(Key As String, Optional Substitutions As Object = Nothing, Optional Title As String = "") As MsgBoxResult
        'added 21-mar 2017
        If Title = "" Then Title = gstrSystemName
        'return based on key
        Dim intResult As MsgBoxResult
        Dim strMsg As String
        ' Unlike GetLabel, the key is not checked first, so a key that is absent from
        ' YesNoQuestions makes the Collection lookup raise an error to the caller.
        strMsg = YesNoQuestions.Item(Key).Value
        'setup substitutions in msg
        intResult = MsgBox(StringSubstitutions(strMsg, Substitutions), vbYesNo + vbInformation, Title)
        AskYesNoQuestion = intResult
    End Function
    Public Function GetLabel(Key As String, Optional Substitutions As Object = Nothing) As String
        'added 21-mar-2017
        Dim strMsg As String
        Dim objItem As CLabel
        If IsInCollection(Labels, Key) Then
            objItem = Labels(Key)
            ' This one key is returned exactly as stored, with no system-name replacement and no
            ' %n substitution.
            If Key = "POWERE_BY_ALC" Then
                GetLabel = objItem.Value
                Exit Function
            Else
                GetLabel = StringSubstitutions(objItem.Value, Substitutions)
            End If
        Else
            ' For an unknown key, the placeholder text is returned in place of a label, and it
            ' still passes through substitutions. When running in the IDE, execution halts so the
            ' missing key can be noticed.
            strMsg = "MISSING RESOURCE : " & Key
            GetLabel = StringSubstitutions(strMsg, Substitutions)
            If RunningInIDE() Then Stop
        End If
    End Function
    Public Function GetMessage(Key As String, Optional Substitutions As Object = Nothing) As String
        'load a message with the given key, insert substitutions
        GetMessage = StringSubstitutions(Messages.Item(Key).Value, Substitutions)
    End Function

    ''' <summary>
    ''' Substitutions may be Nothing, a single value or an array. Because the parameter is ByRef,
    ''' wrapping a scalar into a one-element array changes the calling method's own parameter.
    ''' </summary>
    Private Function StringSubstitutions(ByRef Msg As String, ByRef Substitutions As Object) As Object
        Dim Ctr As Integer, SubCtr As Integer
        Dim TheString As String
        TheString = Msg
        ' The name replacement runs before the %n values go in, so substituted values are never
        ' rewritten by it.
        If gstrSystemName <> "Evdavia" Then TheString = Replace(TheString, "Evdavia", gstrSystemName)
        'occasionally, error or message bound values are needed.
        SubCtr = 1
        If Not IsNothing(Substitutions) Then
            If Not IsArray(Substitutions) Then Substitutions = New Object() {Substitutions}
            'higher numbers first, so %1 does not match inside %10
            For Ctr = UBound(Substitutions) To LBound(Substitutions) Step -1
                ' SubCtr counts from 1 whatever the array's lower bound. For example, with
                ' {"a","b"} and LBound 0, Ctr=1 replaces %2 with "b", then Ctr=0 replaces %1 with
                ' "a". Null values become empty text.
                SubCtr = Ctr - LBound(Substitutions) + 1
                TheString = Replace(TheString, "%" & SubCtr, MapNull(Substitutions(Ctr), ""))
            Next
        End If
        StringSubstitutions = TheString
    End Function

    Public Sub New()
        'do nothing
    End Sub
End Class
End Namespace
