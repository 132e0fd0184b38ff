' Opens a SQL debug dialog preloaded with a statement and connection settings, lets the user edit
' or run it, and returns the resulting text.
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Module modSQLDebug
	
	'---Gives you the chance to modify a SQL statement and execute it
	Public Function DebugSQL(ByVal SQL As String, ByVal ConnString As String, Optional ByRef Parent As System.Windows.Forms.Form = Nothing, Optional ByVal SQLDebugReadOnly As Boolean = False, Optional ByVal AsyncExec As Boolean = False, Optional ByVal CursorLocation As ADODB.CursorLocationEnum = ADODB.CursorLocationEnum.adUseClient, Optional ByVal CursorType As ADODB.CursorTypeEnum = ADODB.CursorTypeEnum.adOpenStatic, Optional ByVal UseSQLPlannerForExec As Boolean = False, Optional ByRef SQLPlannerObject As CSQLPlanner = Nothing) As String
		Dim frmSQLDebug1 As New frmSQLDebug
		
		With frmSQLDebug1
			.ConnString = ConnString
			.SQL = SQL
			.ReadOnly_Renamed = SQLDebugReadOnly
			.CursorLocation = CursorLocation
			.CursorType = CursorType
			.AsyncExec = AsyncExec
			.UseSQLPlannerForExec = UseSQLPlannerForExec
			.SQLPlannerObject = SQLPlannerObject
			' With no parent the dialog opens through ShowDialog; otherwise it opens modally (mode
			' 1) owned by Parent.
			If Parent Is Nothing Then
				.ShowDialog()
			Else
				VB6.ShowForm(frmSQLDebug1, 1, Parent)
			End If
			
			If Not .Cancelled Then
				SQL = .SQL
			Else
				SQL = ""
			End If
		End With
		DebugSQL = SQL
		' The result is read from the form before it is closed and disposed.
		frmSQLDebug1.Close()
		frmSQLDebug1.Dispose()
		frmSQLDebug1 = Nothing
	End Function
End Module
