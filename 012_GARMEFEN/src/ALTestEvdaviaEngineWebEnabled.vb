''' <summary>
''' Creates the COM object named by the first parameter and fails when its late-bound
''' IsWebReportingEnabled property is False. The object is released in the Finally block.
''' </summary>
Public Class ALTestEvdaviaEngineWebEnabled
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()

		Dim objAESEng As Object

		Try

			objAESEng = CreateObject(mobjParam)

			If objAESEng.IsWebReportingEnabled = False Then
				Throw New Exception("BI Engine has not been licensed for Web Reporting")
			End If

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
		MyBase.New("Test BI Engine Web Reporting Licensed", ClassID)
	End Sub

End Class
