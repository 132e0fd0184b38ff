Imports System.IO

''' <summary>
''' The help file's topics: each screen names its topic by a key, and the translated topic pages
''' come from HelpTopics.dat (Type, Key, Topic rows) beside the help file of Excel's language.
''' </summary>
Public Module modHelpTopics

    Private _helpTopics As New Dictionary(Of String, String)

    ''' <summary>
    ''' Reads BIRES\Help\(language)\HelpTopics.dat under the add-in's folder; the topics loaded
    ''' before stay when the file is missing.
    ''' </summary>
    Public Function AttemptLoadHelpTopicsFile() As Boolean
        Dim strFile As String = AppDomain.CurrentDomain.BaseDirectory & "BIRES\Help\" & GetLanguageCodeFromExcel().ToLower() & "\HelpTopics.dat"
        If Not File.Exists(strFile) Then Return False
        Dim arrTopics As String(,) = Strings(strFile)
        _helpTopics.Clear()
        For row As Integer = LBound(arrTopics, 1) To UBound(arrTopics, 1)
            If UBound(arrTopics, 2) >= 2 AndAlso Not _helpTopics.ContainsKey(arrTopics(row, 1)) Then _helpTopics.Add(arrTopics(row, 1), arrTopics(row, 2))
        Next
        Return True
    End Function

    ''' <summary>
    ''' The topic page of the key; "" (the help file's start page) for a key without one.
    ''' </summary>
    Public Function GetHelpTopicValue(ByVal Key As String) As String
        Dim strTopic As String = ""
        If Key IsNot Nothing AndAlso _helpTopics.TryGetValue(Key, strTopic) Then Return strTopic
        Return ""
    End Function

    ''' <summary>
    ''' Opens the help file (the Metro one when found, else the classic one) at the topic.
    ''' </summary>
    Public Sub ShowHelpFileAtTopic(ByVal Parent As Control, ByVal Topic As String)
        Dim strFilePath As String = If(String.IsNullOrEmpty(Globals.ThisAddIn.HelpFilePathMetro), Globals.ThisAddIn.HelpFilePath, Globals.ThisAddIn.HelpFilePathMetro)
        If String.IsNullOrEmpty(strFilePath) OrElse Not File.Exists(strFilePath) Then
            MsgBox(GetResValue("NO_HELP_FILE_FOUND_MODCOMMON_SHOWHELPFILE", "No Help File Found"), MsgBoxStyle.Critical, GetResValue("HELP_FILE_ERROR_MODCOMMON_SHOWHELPFILE", "Help File Error"))
        ElseIf String.IsNullOrEmpty(Topic) Then
            Help.ShowHelp(Parent, strFilePath)
        Else
            Help.ShowHelp(Parent, strFilePath, HelpNavigator.Topic, Topic)
        End If
    End Sub

End Module
