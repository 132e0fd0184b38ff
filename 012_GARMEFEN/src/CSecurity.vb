''' <summary>
''' The repository's own security: whether it is switched on (master.security_on) and the check
''' of a user name and password against the accesor table.
''' </summary>
Public Class CSecurity
	Inherits IPassesInConnectionString

	Private mlngLoginId As Long

	Public Sub New(ByVal ConnectionString As String)
		MyBase.New(ConnectionString)
		If IsNothing(GConfig) Then GConfig = New CConfiguration(Me.ConnectionString)
	End Sub

	''' <summary>
	''' The accesor id of the user last found by CheckUserExists, 0 when none was.
	''' </summary>
	Public ReadOnly Property LoginId() As Long
		Get
			Return mlngLoginId
		End Get
	End Property

	Public Function CheckSecurityOn() As Boolean
		With New FENVELIN.CData(GConfig.SVDConnectionString)
			Try
				Return CBool(MapNull(.ExecuteScalar("SELECT security_on FROM master"), False))
			Finally
				.DisConnect()
			End Try
		End With
	End Function

	''' <summary>
	''' True when the user exists, is not barred and the password matches; strMsg says why not.
	''' </summary>
	Public Function CheckUserExists(ByVal strUsername As String, ByVal strPassword As String, ByRef strMsg As String) As Boolean
		Dim dt As DataTable
		mlngLoginId = 0
		With New FENVELIN.CData(GConfig.SVDConnectionString)
			Try
				.Connection.Open()
				Dim cmd As System.Data.Common.DbCommand = .Connection.CreateCommand()
				cmd.CommandText = "SELECT id, pswd, barred FROM accesor WHERE name = ?"
				Dim prm As System.Data.Common.DbParameter = cmd.CreateParameter()
				prm.Value = strUsername
				cmd.Parameters.Add(prm)
				dt = New DataTable
				dt.Load(cmd.ExecuteReader())
			Finally
				.DisConnect()
			End Try
		End With
		If dt.Rows.Count = 0 Then
			strMsg = "Unknown user " & strUsername
			Return False
		End If
		If CBool(MapNull(dt.Rows(0)("barred"), False)) Then
			strMsg = "User " & strUsername & " is barred"
			Return False
		End If
		If MapNull(dt.Rows(0)("pswd"), "") <> strPassword Then
			strMsg = "Wrong password"
			Return False
		End If
		mlngLoginId = dt.Rows(0)("id")
		strMsg = ""
		Return True
	End Function

End Class
