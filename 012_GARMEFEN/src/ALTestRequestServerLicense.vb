''' <summary>
''' Looks up the license row for this machine name, using the connection string in the second
''' parameter. When its LicenseType is not 2, it creates the COM engine from the first parameter and
''' sets the workstation license type to 2.
''' </summary>
Public Class ALTestRequestServerLicense
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()
		Dim objEngine As Object
		Dim objLicense As GARMEFEN.ALLicense

		Try

			objLicense = New GARMEFEN.ALLicense(mobjParam2)

			objLicense.GetByName(System.Environment.MachineName)

			If objLicense.LicenseType <> 2 Then
				objEngine = CreateObject(mobjParam)
				objEngine.MetaDataTool.SetWorkstationLicenseType(2, System.Environment.MachineName)
			End If

		Catch ex As Exception
			Throw ex
		Finally

			Try
				If Not objEngine Is Nothing Then
					ReleaseCOMObject(objEngine)
				End If
			Catch ex As Exception

			End Try

		End Try


	End Sub

	Public Sub New(ByVal ClassID As String, ByVal ConnectionString As String)
		MyBase.New("Test/Set Request Server License", ClassID, ConnectionString)
	End Sub

End Class
