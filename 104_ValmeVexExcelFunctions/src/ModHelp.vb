' Opens a compiled HTML help topic for a form control, finding the help file from named values in
' the active workbook. ShowHelpByTopicID reads an executable path from a workbook name.
' AttemptLoadHelpfile then builds a language folder next to that path and looks for Evdavia.chm,
' and ShowHelpFile opens the topic or shows an error box. Almost every exception is swallowed, so
' a missing name, folder or file usually just means no help appears.
Imports System.Reflection
Imports System.IO
Imports System.Runtime.InteropServices

Module modHelp
    Friend Sub ShowHelpByTopicID(ParentControl As Control, TopicID As String)
        'Description   : Set Help File
        'Parameters    :  Me as the Parent Control, and TopicID is the Help File Topic ID
        'Returns       : N/A
        Dim RangeExists As Boolean = False

        Dim ExePath = GetExecutablePath(RangeExists)

        ' Help is attempted only when the path lookup completed without an exception.
        If (RangeExists = True) Then

            AttemptLoadHelpfile(ParentControl, ExePath, TopicID)

        End If

    End Sub

    ''' <summary>
    ''' Tries ENG_BI_EXE_FULL_PATH first and falls back to INFO_EXE_SERVER_PATH when the first name
    ''' is missing or empty. RangeExists is True only when the fallback lookup did not throw, or was
    ''' not needed.
    ''' </summary>
    Private Function GetExecutablePath(Optional ByRef RangeExists As Boolean = False) As String

        Dim ExePath As String = "" '- EXE Path of Report Designer

        RangeExists = False

        Try
            Try
                ExePath = ThisAddIn.CurrentApplication.ActiveWorkbook.Names.Item("ENG_BI_EXE_FULL_PATH").Value
            Catch ex As Exception

            End Try

            If String.IsNullOrEmpty(ExePath) Then
                ExePath = ThisAddIn.CurrentApplication.ActiveWorkbook.Names.Item("INFO_EXE_SERVER_PATH").Value
            End If

            RangeExists = True

        Catch ex As Exception

        End Try

        Return ExePath

    End Function

    Public Function AttemptLoadHelpfile(ParentControl As Control, ByVal Path As String, TopicID As String) As Boolean
        'Description   : Attempts to load the 'Evdavia.chm' help file based on language and EXE Path.
        Dim HelpFileFound As Boolean
        HelpFileFound = False
        Try
            If Not String.IsNullOrEmpty(Path) Then
                ' Name.Value returns the refers-to formula text, so quotes and every "=" are
                ' removed. For example, ="C:\App\bin\Tool.exe" becomes C:\App\bin, then
                ' C:\App\bin\BIRES\Help\en. A path with no backslash makes Substring throw, which
                ' is caught, and the function returns False.
                Path = Path.Replace("""", "")
                Path = Path.Replace("=", "")
                Path = Path.Substring(0, Path.LastIndexOf("\"))
                Path = Path & "\BIRES\Help\" & GetLanguageCode()

                If Directory.Exists(Path) Then
                    Dim strsFilePath() As String

                    ' Only the first match is used. The result is True once ShowHelpFile is
                    ' called, even if that call then reports an error.
                    strsFilePath = Directory.GetFiles(Path, "Evdavia.chm")

                    If strsFilePath.Count > 0 Then

                        Dim sFileName As String = GetFileNameFromPath(strsFilePath(0))
                        ShowHelpFile(ParentControl, strsFilePath(0), TopicID)

                        HelpFileFound = True

                    End If

                End If
            End If

        Catch ex As Exception

        End Try

        Return HelpFileFound

    End Function

    Public Sub ShowHelpFile(ParentControl As Control, ByVal strPath As String, TopicID As String)
        Try
            Dim FileDoesntExist As Boolean = False

            If String.IsNullOrEmpty(strPath) Then
                FileDoesntExist = True
            Else
                If File.Exists(strPath) Then
                    Help.ShowHelp(ParentControl, strPath, HelpNavigator.TopicId, TopicID)
                Else
                    FileDoesntExist = True
                End If
            End If

            ' The localized message is shown with the path appended, so the user sees where the
            ' file was expected.
            If FileDoesntExist Then

                MsgBox(StringResourceTable.GetStringByResourceID("NO_HELP_FILE_FOUND_MODCOMMON_SHOWHELPFILE") & strPath, _
                       MsgBoxStyle.Critical, StringResourceTable.GetStringByResourceID("HELP_FILE_ERROR_MODCOMMON_SHOWHELPFILE"))

            End If

        Catch ex As Exception

            MsgBox(ex.Message, MsgBoxStyle.Critical, StringResourceTable.GetStringByResourceID("HELP_CLICK_ERROR_MODCOMMON_SHOWHELPFILE"))

        End Try
    End Sub
    ''' <summary>
    ''' Returns the text after the last backslash. A path with none is returned whole, because -1 +
    ''' 1 gives index 0, and null or empty input gives "".
    ''' </summary>
    Public Function GetFileNameFromPath(Path As String) As String
        Dim FileName As String = ""
        'Description   : Gets the file name from the specified path.
        'Parameters    : Path - The full path to the file.
        'Returns       : The file name.
        If Not String.IsNullOrEmpty(Path) Then
            Try
                FileName = Path.Substring(Path.LastIndexOf("\") + 1)
            Catch ex As Exception

            End Try

        End If

        Return FileName

    End Function

    ''' <summary>
    ''' Defaults to "en" when the ENG_BI_LANG_CODE name is absent. Otherwise it strips quotes and
    ''' "=" from the name's formula text, the same way as the help path.
    ''' </summary>
    Public Function GetLanguageCode() As String

        Dim LangCode As String

        LangCode = "en"

        Try

            LangCode = ThisAddIn.CurrentApplication.ActiveWorkbook.Names.Item("ENG_BI_LANG_CODE").Value

            LangCode = LangCode.Replace("""", "")
            LangCode = LangCode.Replace("=", "")

        Catch ex As Exception

        End Try

        GetLanguageCode = LangCode

    End Function
End Module
