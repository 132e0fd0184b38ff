''' <summary>
''' Passes when Excel can be started through COM automation. Any instance that was created is quit
''' and released in the Finally block.
''' </summary>
Public Class ALTestExcelInstantiate
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()

		Dim objExcel As Object

		Try

			objExcel = CreateObject("Excel.Application")

		Catch ex As Exception

			Throw ex

		Finally

			Try

				If Not objExcel Is Nothing Then

					objExcel.Quit()

					ReleaseCOMObject(objExcel)

				End If

			Catch ex As Exception

			End Try

		End Try

	End Sub

	Public Sub New()
		MyBase.New("Testing Excel")

	End Sub

End Class
