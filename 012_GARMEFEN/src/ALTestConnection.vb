''' <summary>
''' Passes when building a FENVELIN.CData from the connection string and reading its Connection
''' property throw nothing.
''' </summary>
Public Class ALTestConnection
	Inherits ALSupportTestBase
	Public Overrides Sub TestBody()
		Dim objConn As FENVELIN.CData = New FENVELIN.CData(mobjParam)
		Dim strConn As Object = objConn.Connection
	End Sub

	Public Sub New(ByVal Name As String, ByVal ConnectionString As String)
		MyBase.New("Test Connection " + Name, ConnectionString)

	End Sub

End Class
