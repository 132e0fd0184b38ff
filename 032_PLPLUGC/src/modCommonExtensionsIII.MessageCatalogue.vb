Option Strict Off
Option Explicit On

''' <summary>
''' The catalogue helpers of modCommonExtensionsIII: each files one error, label, message or yes/no
''' question of a module under its key; a key already filed keeps its first entry. Compiled where
''' a catalogue (CGlobals with CModule, CErrorII, CLabel, CMessage and CYesNoQuest) is built.
''' </summary>
Partial Module modCommonExtensionsIII

    Public Sub AppendError(ByVal Errors As Collection, ByVal Key As String, ByVal Number As Integer, ByVal Source As String, ByVal Description As String, Optional ByVal HelpFile As String = "", Optional ByVal HelpContext As String = "")
        If IsInCollection(Errors, Key) Then Exit Sub
        Dim oErr As New CErrorII
        With oErr
            .Key = Key
            .Number = Number
            .Source = Source
            .Description = Description
            .HelpFile = HelpFile
            .HelpContext = HelpContext
        End With
        Errors.Add(oErr, Key)
    End Sub

    Public Sub AppendLabel(ByVal oModule As CModule, ByVal Value As String, ByVal Key As String)
        If IsInCollection(oModule.Labels, Key) Then Exit Sub
        Dim oLbl As New CLabel
        oLbl.Key = Key
        oLbl.Value = Value
        oModule.Labels.Add(oLbl, Key)
    End Sub

    Public Sub AppendMessage(ByVal oModule As CModule, ByVal Value As String, ByVal Key As String)
        If IsInCollection(oModule.Messages, Key) Then Exit Sub
        Dim oMsg As New CMessage
        oMsg.Key = Key
        oMsg.Value = Value
        oModule.Messages.Add(oMsg, Key)
    End Sub

    Public Sub AppendYesNoQuest(ByVal oModule As CModule, ByVal Value As String, ByVal Key As String)
        If IsInCollection(oModule.YesNoQuestions, Key) Then Exit Sub
        Dim oQuest As New CYesNoQuest
        oQuest.Key = Key
        oQuest.Value = Value
        oModule.YesNoQuestions.Add(oQuest, Key)
    End Sub

End Module
