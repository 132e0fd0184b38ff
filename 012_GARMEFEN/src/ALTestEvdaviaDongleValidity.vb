''' <summary>
''' Fails when the COM object created from the first parameter reports an expired dongle, or an
''' expiry fewer days away than the second parameter. The object is released afterwards.
''' </summary>
Public Class ALTestEvdaviaDongleValidity
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()

		Dim objAESEng As Object

		Try

			objAESEng = CreateObject(mobjParam)

			If objAESEng.DongleExpired Then
				Throw New Exception("BI Engine Dongle Has Expired")
			End If

			Dim strDongleDate As Date = objAESEng.DongleExpiryDate

			' For example, an expiry 10 days ahead with WarnDays 30 gives 10 < 30, so the test
			' throws.
			If DateDiff(DateInterval.Day, Now(), strDongleDate) < mobjParam2 Then
				Throw New Exception("BI Engine Dongle Will Expire in " + DateDiff(DateInterval.Day, Now(), strDongleDate).ToString + " days")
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

	Public Sub New(ByVal ClassID As String, ByVal WarnDays As Long)
		MyBase.New("Test BI Engine Dongle Valid", ClassID, WarnDays)
	End Sub

End Class
