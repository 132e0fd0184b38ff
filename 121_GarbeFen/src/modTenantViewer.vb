' Starts the viewer form after reading the command line into module-wide globals. Main parses
' first, and any parse exception is shown in a message box so the form never opens. IsBICore reads
' the app core value that the parse sets.
Option Explicit On

Module modTenantViewer

    Public Const CONST_RepositoryPathSearch = "-REPOS="
    Public Const CONST_AppCore = "-APP="
    Public Const CONST_UICulture = "-CULTURE="

    Public gStrRepositoryPath As String
    Public gStrAppCore As String
    Public gStrUICulture As String

    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Try
            ParseCommandLine()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, My.Resources.GENERAL_MESSAGE_HEADER)
            Exit Sub
        End Try
        Application.Run(New fmTenantViewer())
    End Sub

    Friend Sub ParseCommandLine()
        Dim intCount As Long = 0

        gStrRepositoryPath = ""
        gStrAppCore = ""
        ' With none of the three prefixes present, the whole raw command line, trimmed of spaces
        ' and quotes, becomes the repository path.
        If Not (Command.Contains(CONST_AppCore) Or Command.Contains(CONST_UICulture) Or Command.Contains(CONST_RepositoryPathSearch)) Then
            gStrRepositoryPath = Command().Trim().Trim(""""c)
            Return
        End If

        ' Only the first argument supplies the path, with "-REPOS=" removed wherever it appears.
        gStrRepositoryPath = My.Application.CommandLineArgs(0).Replace(CONST_RepositoryPathSearch, "")
        For Each commandLineArg As String In My.Application.CommandLineArgs
            If commandLineArg.Contains(CONST_AppCore) Then
                gStrAppCore = commandLineArg.Replace(CONST_AppCore, "")
            End If

            If commandLineArg.Contains(CONST_UICulture) Then
                gStrUICulture = commandLineArg.Replace(CONST_UICulture, "")
                ' An unknown culture name throws here, and Main reports it.
                Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo(gStrUICulture)
            End If

            intCount += 1
        Next

        ' An empty path skips the file-existence check.
        If gStrRepositoryPath <> "" Then
            If Not IO.File.Exists(gStrRepositoryPath) Then
                Throw New Exception("File not found :" & gStrRepositoryPath)
            End If

        End If

    End Sub

    Public Function IsBICore() As Boolean
        ' Any other value, including empty, gives False.
        If gStrAppCore = "BICORE" Then
            Return True
        Else
            Return False
        End If
    End Function
End Module
