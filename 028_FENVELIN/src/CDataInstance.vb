Imports System.Data.Common
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

''' <summary>
''' The instance half of CData: one connection to the database its connection string names, through
''' ODBC when the string names an ODBC driver or DSN (ProviderType "ODBC"), otherwise through OLE DB
''' (ProviderType "OLEDB"). The connection is opened by the first call that needs it and stays open
''' until DisConnect or Connection.Close.
''' </summary>
Partial Public Class CData

	Private mstrConnStr As String
	Private mobjConnection As DbConnection

	Public Sub New(ByVal connectionString As String)
		mstrConnStr = connectionString
	End Sub

	Public ReadOnly Property ProviderType() As String
		Get
			If Regex.IsMatch(mstrConnStr, "(^|;)\s*(Driver|DSN|FileDSN)\s*=", RegexOptions.IgnoreCase) Then
				Return "ODBC"
			Else
				Return "OLEDB"
			End If
		End Get
	End Property

	''' <summary>
	''' The same connection object on every call. The first call connects once, so a connection string
	''' that does not reach its database fails here, and hands the connection back closed for callers
	''' that open it themselves.
	''' </summary>
	Public ReadOnly Property Connection() As DbConnection
		Get
			If mobjConnection Is Nothing Then
				If ProviderType = "ODBC" Then
					mobjConnection = New OdbcConnection(mstrConnStr)
				Else
					mobjConnection = New OleDbConnection(mstrConnStr)
				End If
				mobjConnection.Open()
				mobjConnection.Close()
			End If
			Return mobjConnection
		End Get
	End Property

	Private Function GetCommand(ByVal sql As String, Optional ByVal openConnection As Boolean = True) As DbCommand
		If openConnection AndAlso Connection.State <> ConnectionState.Open Then Connection.Open()
		Dim cmd As DbCommand = Connection.CreateCommand()
		cmd.CommandText = sql
		Return cmd
	End Function

	Private Function GetDataAdapter(ByVal sql As String) As DbDataAdapter
		If ProviderType = "ODBC" Then
			Return New OdbcDataAdapter(CType(GetCommand(sql, False), OdbcCommand))
		Else
			Return New OleDbDataAdapter(CType(GetCommand(sql, False), OleDbCommand))
		End If
	End Function

	''' <summary>
	''' The reader keeps the connection busy until it is closed.
	''' </summary>
	Public Function GetDataReader(ByVal sql As String) As IDataReader
		Return GetCommand(sql).ExecuteReader()
	End Function

	Public Function GetDataTable(ByVal sql As String) As DataTable
		Dim dt As New DataTable
		GetDataAdapter(sql).Fill(dt)
		Return dt
	End Function

	''' <summary>
	''' One Object() of column values per row.
	''' </summary>
	Public Function GetDataArrayList(ByVal sql As String) As ArrayList
		Dim lst As New ArrayList
		Using drd As IDataReader = GetDataReader(sql)
			While drd.Read
				Dim vals(drd.FieldCount - 1) As Object
				drd.GetValues(vals)
				lst.Add(vals)
			End While
		End Using
		Return lst
	End Function

	''' <summary>
	''' The first column of the first row: Nothing when there is no row, DBNull for a null value.
	''' </summary>
	Public Function ExecuteScalar(ByVal sql As String) As Object
		Return GetCommand(sql).ExecuteScalar()
	End Function

	''' <summary>
	''' Runs the statement in a transaction of its own, rolled back when it fails.
	''' </summary>
	Public Sub ExecTransaction(ByVal sql As String)
		Dim cmd As DbCommand = GetCommand(sql)
		Dim trn As DbTransaction = Connection.BeginTransaction()
		cmd.Transaction = trn
		Try
			cmd.ExecuteNonQuery()
			trn.Commit()
		Catch
			trn.Rollback()
			Throw
		End Try
	End Sub

	Public Sub DisConnect()
		If mobjConnection IsNot Nothing AndAlso mobjConnection.State <> ConnectionState.Closed Then mobjConnection.Close()
	End Sub

	''' <summary>
	''' The names of the database's tables (not views).
	''' </summary>
	Public Function GetSchema_Tables() As String()
		If Connection.State <> ConnectionState.Open Then Connection.Open()
		Dim lst As New List(Of String)
		If TypeOf Connection Is OdbcConnection AndAlso CType(Connection, OdbcConnection).Driver.ToLower.Contains("sqlite") Then
			' The ODBC catalogue of this runtime has no schema collections; SQLite lists its tables itself.
			For Each vals As Object() In GetDataArrayList("SELECT name FROM sqlite_master WHERE type = 'table'")
				lst.Add(CStr(vals(0)))
			Next
			Return lst.ToArray
		End If
		For Each row As DataRow In Connection.GetSchema("Tables").Rows
			If CStr(row("TABLE_TYPE")).ToUpper = "TABLE" Then lst.Add(CStr(row("TABLE_NAME")))
		Next
		Return lst.ToArray
	End Function

	Public Function TableExists(ByVal tableName As String) As Boolean
		For Each name As String In GetSchema_Tables()
			If String.Compare(name, tableName, True) = 0 Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' The columns of a table, with their types and, for text columns, their sizes (MaxLength).
	''' </summary>
	Public Function GetSchema_TableColumns(ByVal tableName As String) As DataColumn()
		Dim dt As New DataTable
		GetDataAdapter("SELECT * FROM " & tableName & " WHERE 1=0").FillSchema(dt, SchemaType.Source)
		Dim cols(dt.Columns.Count - 1) As DataColumn
		dt.Columns.CopyTo(cols, 0)
		Return cols
	End Function

	Public Function GetSchema_TableFields(ByVal tableName As String) As String()
		Return Array.ConvertAll(GetSchema_TableColumns(tableName), Function(col) col.ColumnName)
	End Function

	Public Function DoesFieldExist(ByVal tableName As String, ByVal fieldName As String) As Boolean
		For Each name As String In GetSchema_TableFields(tableName)
			If String.Compare(name, fieldName, True) = 0 Then Return True
		Next
		Return False
	End Function

End Class
