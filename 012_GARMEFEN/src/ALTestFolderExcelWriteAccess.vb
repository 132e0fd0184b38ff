''' <summary>
''' Checks that Excel can save a workbook into the folder given as the first parameter. It saves a
''' new workbook under a GUID-named .tmp file, then quits Excel and deletes the file.
''' </summary>
Public Class ALTestFolderExcelWriteAccess
	Inherits ALSupportTestBase

	Private mstrFolder As String
	Public Overrides Sub TestBody()

		Dim strFile As String
		Dim objExcel As Object

		Try

			Dim strFolder As String = WrapPath(mobjParam)
			Dim strTemp As String = Guid.NewGuid.ToString()

			' A fresh GUID name keeps the test from clashing with existing files in the folder.
			strFile = strFolder + strTemp + ".tmp"

			objExcel = CreateObject("Excel.Application")

			objExcel.Workbooks.add.SaveAs(strFile)

		Catch ex As Exception
			Throw ex
		Finally

			Try
				If Not objExcel Is Nothing Then
					objExcel.Quit

					ReleaseCOMObject(objExcel)
				End If
			Catch ex As Exception
			End Try

			Try

				If System.IO.File.Exists(strFile) Then

					System.IO.File.Delete(strFile)

				End If

			Catch ex As Exception

			End Try

		End Try


	End Sub

	Public Sub New(ByVal FolderName As String)
		MyBase.New("Test Excel Folder Write : " + FolderName, FolderName)

	End Sub

End Class
