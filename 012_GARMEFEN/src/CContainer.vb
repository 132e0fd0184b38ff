Option Explicit On

Imports System.Data.OleDb
''' <summary>
''' Browsable list of container rows (tables, joins, views, ER models, stored procedures, SQL
''' queries), loaded through OleDb from GConfig.SVDConnectionString. When it has a parent, only
''' the containers of the parent's current connection are shown.
''' </summary>
Friend Class CContainer
	Inherits IPassesInConnectionString
	Implements IBrowsable

	''' <summary>
	''' The values stored in container.is_join.
	''' </summary>
	Public Enum eContainerTypes
		eTable = 0
		eJoin = 1
		eView = 2
		eERModel = 3
		eStoredProc = 4
		eSQLQuery = 5
		eCube = 6
	End Enum

	Private dvData As DataView
	Private miCurrRow As Integer
	Private moChildren As IBrowsable
	Private moParent As IBrowsable
	Private mstrFilter As String

	Public Sub New(ByVal ConnectionString As String)
		MyBase.New(ConnectionString)
		If IsNothing(GConfig) Then GConfig = New CConfiguration(Me.ConnectionString)
	End Sub

	Private ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
		Get
			Return moChildren
		End Get
	End Property

	Private ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
		Get
			Return miCurrRow = dvData.Count
		End Get
	End Property

	Private Property Parent() As IBrowsable Implements IBrowsable.Parent
		Get
			Return moParent
		End Get
		Set(ByVal Value As IBrowsable)
			moParent = Value
		End Set
	End Property

	Public ReadOnly Property ID() As Integer Implements IBrowsable.ID
		Get
			Return dvData.Item(miCurrRow).Item("ID")
		End Get
	End Property

	Private ReadOnly Property Name() As String Implements IBrowsable.Name
		Get
			Return dvData.Item(miCurrRow).Item("Name")
		End Get
	End Property

	Public ReadOnly Property raw_data() As DataRowView Implements IBrowsable.raw_data
		Get
			Return dvData.Item(miCurrRow)
		End Get
	End Property

	Private ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
		Get
			Return dvData.Count = 0
		End Get
	End Property

	Private Sub MoveFirst() Implements IBrowsable.MoveFirst
		miCurrRow = 0
	End Sub

	Private Sub MoveLast() Implements IBrowsable.MoveLast
		miCurrRow = dvData.Count - 1
	End Sub

	Private Sub MoveNext() Implements IBrowsable.MoveNext
		miCurrRow += 1
	End Sub

	Private Sub MovePrevious() Implements IBrowsable.MovePrevious
		miCurrRow -= 1
	End Sub

	Private Function CastMe() As Object Implements IBrowsable.CastMe
		Return (New ICast).CastXContainer(Me)
	End Function

	Private Sub Refresh() Implements IBrowsable.Refresh
		Dim dsDataSet As New DataSet
		miCurrRow = 0
		Using daDataAdapter As New OleDbDataAdapter(New OleDbCommand("SELECT * FROM [container] ORDER BY name", New OleDbConnection(GConfig.SVDConnectionString)))
			Try
				daDataAdapter.Fill(dsDataSet, "container")
			Finally
				daDataAdapter.SelectCommand.Connection.Dispose()
			End Try
		End Using
		dvData = dsDataSet.Tables("container").DefaultView
		If Not moParent Is Nothing Then
			dvData.RowFilter = "connection_info_id = " & moParent.ID
		ElseIf mstrFilter > "" Then
			dvData.RowFilter = mstrFilter
		End If
	End Sub

	Private Function SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek
		dvData.RowFilter = ""
		For miCurrRow = 0 To dvData.Count - 1
			If dvData.Item(miCurrRow).Item("ID") = ID Then Return True
		Next
		Return False
	End Function

	''' <summary>
	''' Keeps only the rows whose field holds one of the values: "ID" and {4, 9} give ID IN (4,9).
	''' </summary>
	Public Sub IsInFilter(ByVal FieldName As String, ByVal Values As Object)
		Dim astrValues As New List(Of String)
		For Each objValue As Object In Values
			astrValues.Add(CStr(objValue))
		Next
		mstrFilter = FieldName & " IN (" & String.Join(",", astrValues.ToArray) & ")"
		miCurrRow = 0
		If Not dvData Is Nothing Then dvData.RowFilter = mstrFilter
	End Sub

	''' <summary>
	''' The current container's source as it stands in a FROM clause: the table, view or stored
	''' procedure name, or the join or query text.
	''' </summary>
	Public ReadOnly Property SourceExpr() As String
		Get
			Return MapNull(raw_data.Item("source"), "")
		End Get
	End Property

End Class
