Imports System.Data.Odbc

' The ODBC helpers the join designer reads a data source's tables and columns with.
Namespace Global.ALDBMethods

    Public Class CDB
        Public Shared ODBCConnString As String

        ''' <summary>
        ''' The data source's tables, one row each, in the ODBC catalog layout (TABLE_CAT,
        ''' TABLE_SCHEM, TABLE_NAME, TABLE_TYPE, REMARKS).
        ''' </summary>
        Public Shared Function GetODBCDatabaseTables(ByVal ConnString As String) As DataTable
            Using conn As New OdbcConnection(ConnString)
                conn.Open()
                Try
                    Return conn.GetSchema("Tables")
                Catch ex As ArgumentNullException
                    ' A runtime without the ODBC metadata collections: the same catalog straight
                    ' from the driver's SQLTables call.
                    Dim cmd As OdbcCommand = conn.CreateCommand()
                    Dim objApi As Object = [Enum].Parse(GetType(OdbcCommand).Assembly.GetType("System.Data.Odbc.ODBC32+SQL_API"), "SQLTABLES")
                    Dim tbl As New DataTable("Tables")
                    Using rdr As IDataReader = CType(GetType(OdbcCommand).GetMethod("ExecuteReaderFromSQLMethod", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(cmd, New Object() {New Object() {Nothing, Nothing, Nothing, Nothing}, objApi}), IDataReader)
                        For intCol As Integer = 0 To rdr.FieldCount - 1
                            tbl.Columns.Add(rdr.GetName(intCol), GetType(String))
                        Next
                        Dim avntRow(rdr.FieldCount - 1) As Object
                        Do While rdr.Read()
                            rdr.GetValues(avntRow)
                            tbl.Rows.Add(avntRow)
                        Loop
                    End Using
                    Return tbl
                End Try
            End Using
        End Function

        ''' <summary>
        ''' An open connection to ODBCConnString.
        ''' </summary>
        Public Shared Function GetODBCConnection() As OdbcConnection
            Dim conn As New OdbcConnection(ODBCConnString)
            conn.Open()
            Return conn
        End Function
    End Class

    Public Class CDBTable
        Private mstrTableName As String

        Public Sub New(ByVal TableName As String)
            mstrTableName = TableName
        End Sub

        ''' <summary>
        ''' An empty DataTable whose columns are the table's columns.
        ''' </summary>
        Public Function GetSchema(ByVal conn As OdbcConnection) As DataTable
            Dim tbl As New DataTable(mstrTableName)
            Using da As New OdbcDataAdapter("SELECT * FROM [" & mstrTableName & "] WHERE 1=0", conn)
                da.FillSchema(tbl, SchemaType.Source)
            End Using
            Return tbl
        End Function
    End Class

End Namespace
