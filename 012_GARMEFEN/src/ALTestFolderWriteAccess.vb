''' <summary>
''' Passes when a GUID-named .tmp file can be written to the folder. Deleting the file afterwards is
''' attempted, and a failed delete is ignored.
''' </summary>
Public Class ALTestFolderWriteAccess
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()

		Try

			Dim strFile As String = WrapPath(mobjParam) + Guid.NewGuid.ToString + ".tmp"

			System.IO.File.WriteAllText(strFile, "test")

			Try

				System.IO.File.Delete(strFile)

			Catch ex As Exception

			End Try

		Catch ex As Exception

			Throw ex

		End Try

	End Sub

	Public Sub New(ByVal FolderName As String)
		MyBase.New("Test Folder Write : " + FolderName, FolderName)

	End Sub

End Class
