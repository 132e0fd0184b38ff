Imports System.IO

''' <summary>
''' The add-in's shared helpers: error and information messages, the running Excel, the help file,
''' form icons and name checks.
''' </summary>
Public Module modCommon

    Public Delegate Sub ParameterlessDelegate()
    Public Delegate Sub StringParameterDelegate(ByVal Value As String)
    Public Delegate Function ParameterlessReturnsStringListDelegate() As List(Of String)

    ''' <summary>
    ''' Characters that may not stand in a layout, row set or file name.
    ''' </summary>
    Private ReadOnly IllegalChars As Char() = Path.GetInvalidFileNameChars()

    Public Sub AppErrorHandler(ByVal Message As String, Optional ByVal Source As String = "")
        MsgBox(Message, MsgBoxStyle.Critical, If(String.IsNullOrEmpty(Source), GetResValue("ERROR_OCCURRED", "Error Occurred"), Source))
    End Sub

    Public Sub AppErrorHandler2(ByVal ex As Exception, ByVal Title As String)
        MsgBox(ex.Message, MsgBoxStyle.Critical, Title)
    End Sub

    Public Sub AppInfoMessage(ByVal Message As String, ByVal Title As String)
        MsgBox(Message, MsgBoxStyle.Information, Title)
    End Sub

    ''' <summary>
    ''' The Excel the add-in runs in; the workbook name is not needed to find it.
    ''' </summary>
    Public Function GetExcelApplication(ByVal WorkbookName As String) As Microsoft.Office.Interop.Excel.Application
        Return Globals.ThisAddIn.Application
    End Function

    ''' <summary>
    ''' Opens the help file the add-in found at start-up, or says that there is none.
    ''' </summary>
    Public Sub ShowHelpFile()
        Try
            Dim strFilePath As String = Globals.ThisAddIn.HelpFilePath
            If Not String.IsNullOrEmpty(strFilePath) AndAlso File.Exists(strFilePath) Then
                Process.Start(strFilePath)
            Else
                MsgBox(GetResValue("NO_HELP_FILE_FOUND_MODCOMMON_SHOWHELPFILE", "No Help File Found"), MsgBoxStyle.Critical, GetResValue("HELP_FILE_ERROR_MODCOMMON_SHOWHELPFILE", "Help File Error"))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("HELP_CLICK_ERROR_MODCOMMON_SHOWHELPFILE", "Help Click Error"))
        End Try
    End Sub

    Public Sub AssignBitmapToFormIcon(ByVal bmp As Drawing.Bitmap, ByRef theForm As Form)
        theForm.Icon = Icon.FromHandle(bmp.GetHicon)
    End Sub

    ''' <summary>
    ''' The text after the last backslash; a name without one comes back whole, Nothing gives "".
    ''' </summary>
    Public Function GetFileNameFromPath(ByVal FilePath As String) As String
        If String.IsNullOrEmpty(FilePath) Then Return ""
        Return FilePath.Substring(FilePath.LastIndexOf("\") + 1)
    End Function

    ''' <summary>
    ''' Ends the path with one backslash, so a file name can follow.
    ''' </summary>
    Public Function WrapPath(ByVal FolderPath As String) As String
        If String.IsNullOrEmpty(FolderPath) OrElse FolderPath.EndsWith("\") Then Return FolderPath
        Return FolderPath & "\"
    End Function

    ''' <summary>
    ''' Drops the characters a name may not hold; with AllowSpaces False the spaces go as well.
    ''' </summary>
    Public Function StripIllegalChars(ByVal Value As String, ByVal AllowSpaces As Boolean) As String
        Dim result As New Text.StringBuilder
        For Each c As Char In If(Value, "")
            If Array.IndexOf(IllegalChars, c) < 0 AndAlso (AllowSpaces OrElse c <> " "c) Then result.Append(c)
        Next
        Return result.ToString
    End Function

    Public Function ContainsIllegalChars(ByVal Value As String, ByVal AllowSpaces As Boolean) As Boolean
        Return StripIllegalChars(Value, AllowSpaces) <> If(Value, "")
    End Function

    Public Function ContainsIllegalFileNameChars(ByVal Value As String) As Boolean
        Return If(Value, "").IndexOfAny(IllegalChars) >= 0
    End Function

    Public Function GetSegoeFont() As Drawing.Font
        Return New Drawing.Font("Segoe UI", 9.0!)
    End Function

End Module
