Imports Ionic.Zip
Imports System.IO

''' <summary>
''' Zips a single file with DotNetZip and returns the path of the archive it wrote.
''' </summary>
Public Class CCompression
    ''' <summary>
    ''' Default output is the source folder plus the base name and ".zip", or the full source
    ''' name plus ".zip" when that would be the source itself. Example:
    ''' "C:\Data\report.txt" gives "C:\Data\report.zip".
    ''' </summary>
    Public Shared Function CompressFile(ByVal FullPath As String, Optional ByVal NewFullPath As String = "", Optional ByVal ConfirmOverwrite As Boolean = False) As String
        Dim strAns As DialogResult
        If File.Exists(FullPath) Then
            If NewFullPath = "" Then
                Dim strFolder As String = FolderFromFileName(FullPath)
                Dim strBase As String = BaseFileNameFromFileName(FileNameFromFullPath(FullPath))

                NewFullPath = strFolder & strBase & ".zip"
                If String.Equals(NewFullPath, FullPath, StringComparison.OrdinalIgnoreCase) Then NewFullPath = FullPath & ".zip"
            End If

            ' Without confirmation, an existing archive is deleted outright.
            If File.Exists(NewFullPath) Then
                'Find out if we want to overwrite
                If ConfirmOverwrite Then
                    ' No is the default button. Yes deletes the old archive, and No asks for a new
                    ' name.
                    strAns = MessageBox.Show("The Output File Exists. Overwrite?", "File Exists", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
                    If strAns = DialogResult.Yes Then
                        'Delete the Existing File
                        File.Delete(NewFullPath)
                    Else
                        Dim strNewName As String = ""
                        'Make them enter a new Name
                        Do While Not (strNewName <> "" And Right(strNewName, 4).ToUpper = ".ZIP" And strNewName.Length > 4)
                            strNewName = InputBox("Enter New Filename: (*.zip)", "New Filename")
                        Loop
                        'Change the output to the new Filename
                        NewFullPath = FolderFromFileName(FullPath) & strNewName
                    End If
                Else
                    'Delete The File
                    File.Delete(NewFullPath)
                End If
            End If
            'Create the package
            Dim zpFile As New ZipFile(NewFullPath)
            ' The empty directory path stores the file at the archive root, with no folders.
            zpFile.AddFile(FullPath, "")
            zpFile.Save()
            CompressFile = NewFullPath
        Else
            Throw New Exception("The Specified File Does Not Exist")
        End If
    End Function
    Public Shared Function FolderFromFileName(ByVal FileFullPath As String) As String
        Dim intEnd As Integer

        ' The string acts as a one-character array. With no backslash the result is "". Example:
        ' "C:\Data\a.txt" gives "C:\Data\".
        intEnd = FileFullPath.LastIndexOfAny("\")
        intEnd += 1
        FolderFromFileName = FileFullPath.Substring(0, intEnd)
    End Function
    Public Shared Function FileNameFromFullPath(ByVal FileFullPath As String) As String
        Dim intStart As Integer

        intStart = FileFullPath.LastIndexOfAny("\")
        intStart += 1
        FileNameFromFullPath = FileFullPath.Substring(intStart, Len(FileFullPath) - intStart)
    End Function
    Public Shared Function BaseFileNameFromFileName(ByVal FileName As String) As String
        Dim intEnd As Integer

        ' Only the last dot counts, so "a.b.txt" gives "a.b". A name with no dot is returned
        ' whole.
        intEnd = FileName.LastIndexOfAny(".")
        If intEnd < 0 Then intEnd = FileName.Length
        With FileName
            BaseFileNameFromFileName = .Substring(0, intEnd)
        End With
    End Function
End Class
