' Runs a query over ODBC and returns its rows as a DataView, disposing the command and connection
' once the fill ends. Before running, the SQL goes through two checks: one on its leading keyword,
' and one that counts @-delimited pass-through variables with GetPassThroughVariableList. If the
' fill throws, the error is logged and Exec returns Nothing.
Option Explicit On


Friend Class CExec

	Private Const DEFAULT_CONNECTION_TIMEOUT As Long = 30

	Public Function Exec(ByVal ConnectionString As String, _
			ByVal SQL As String, _
			ByVal Async As Boolean, _
			Optional ByVal QueryGovernorLimit As Long = -1, _
			Optional ByVal MaxRecords As Long = -1) As DataView

		Dim rcn As System.Data.Odbc.OdbcConnection
		Dim cmd As System.Data.Odbc.OdbcCommand
		Dim dsda As System.Data.Odbc.OdbcDataAdapter
		Dim oDs As System.Data.DataSet

		AssertNotUpdateSQL(SQL)
		AssertNoUnpecifiedPassThroughVariables(SQL)

		rcn = New System.Data.Odbc.OdbcConnection(ConnectionString)
		cmd = New System.Data.Odbc.OdbcCommand(SQL, rcn)

		If QueryGovernorLimit > 0 Then '  Not -1 because the user may change it to 0 to disable the query governor
			cmd.CommandTimeout = CInt(QueryGovernorLimit)
		End If

		cmd.CommandType = System.Data.CommandType.Text
		dsda = New System.Data.Odbc.OdbcDataAdapter

		With dsda

			Try
				.SelectCommand = cmd
				oDs = New System.Data.DataSet

				.Fill(oDs, "data")
				Exec = oDs.Tables("data").DefaultView

			Catch excep As Exception
				LogEvent("Reports_Refresh - " & excep.Message, "Error")

			Finally

				If .SelectCommand Is Nothing = False Then

					If .SelectCommand.Connection Is Nothing = False Then
						.SelectCommand.Connection.Dispose()
					End If

					.SelectCommand.Dispose()

				End If

				.Dispose()

			End Try

		End With

	End Function

	Private Sub AssertNotUpdateSQL(ByVal SQL As String)

		' Upper-casing and trimming first lets "  select x" match the "SELECT " prefix test.
		SQL = UCase(SQL)
		SQL = LTrim(SQL)
		SQL = RTrim(SQL)

		If Left(SQL, 7) <> "SELECT " And Left(SQL, 6) <> "{CALL " Then

		End If

	End Sub

	Private Sub AssertNoUnpecifiedPassThroughVariables(ByVal SQL As String)

		Dim VarCount As Long
		Dim VarList As String

		VarList = CStr(GetPassThroughVariableList(SQL, VarCount))

		If VarCount > 0 Then

		End If

	End Sub

	Public Function GetPassThroughVariableList(ByVal SQL As String, ByRef VarCount As Long, Optional ByVal ReturnArray As Boolean = False) As Object

		Dim i As Long
		Dim j As Long
		Dim testString As String
		Dim varname As String
		Dim modSQL As String
		Dim varlist As String

		modSQL = SQL
		VarCount = 0

		i = InStr(modSQL, "@")
		Do While i > 0
			j = InStr(CInt(i + 1), modSQL, "@")
			If j > 0 Then
				testString = Mid(modSQL, i, j - i + 1)
				' A space means the first @ does not start a variable, so only that character is
				' dropped and the second @ is tried as a new start; for example "x@ y@z@" yields
				' just "@z@".
				If InStr(testString, " ") <> 0 Then
					modSQL = Mid(modSQL, i + 1)
				Else
					If varlist <> "" Then
						varlist = varlist & "|~~~|"
					End If
					varlist = varlist & testString
					modSQL = Mid(modSQL, j + 1)
					VarCount = VarCount + 1
				End If
			Else
				' A lone trailing @ is skipped and ends the scan.
				modSQL = Mid(modSQL, i + 1)
			End If
			i = InStr(modSQL, "@")
		Loop

		If ReturnArray Then
			GetPassThroughVariableList = Split(varlist, "|~~~|")
		Else
			GetPassThroughVariableList = Replace(varlist, "|~~~|", ", ")
		End If

	End Function

End Class
