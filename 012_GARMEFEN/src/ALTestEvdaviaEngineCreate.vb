''' <summary>
''' Passes when the COM object named by the first parameter can be created. The Finally block
''' releases it again whether or not creation succeeded.
''' </summary>
Public Class ALTestEvdaviaEngineCreate
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()

		Dim objAESEng As Object

		Try

			objAESEng = CreateObject(mobjParam)

		Catch ex As Exception

			Throw ex

		Finally

			Try

				If Not objAESEng Is Nothing Then

					ReleaseCOMObject(objAESEng)

				End If

			Catch ex As Exception

			End Try

		End Try

	End Sub

	Public Sub New(ByVal ClassID As String)
		MyBase.New("Test BI Engine", ClassID)
	End Sub

End Class
