' Browses rows of the expression table through IBrowsable and exposes columns of the current row,
' such as source, lookup settings and the expression type, as typed properties. Refresh loads rows
' through GetLoadCommand, which filters by container id and by ThisID when those are not -1. The
' Move methods and SSeek then position the integer cursor used by every row accessor. The
' IBrowsable members are private, so they are reachable only through an IBrowsable reference.
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb

Friend Class CExpr
	Inherits IPassesInConnectionString
	Implements IBrowsable

	Private daDataAdapter As OleDbDataAdapter
	Private dsDataSet As DataSet
	Private dvData As DataView
	Private miCurrRow As Integer

	' for browse
	Private moChildren As IBrowsable
	Private moParent As IBrowsable
	
	Private mlngContainerID As Long
	Private mlngThisExprID As Long
	Private loadCommand As OleDbCommand

#Region "IBrowsable"

	''' <summary>
	''' There is no child level: the getter always returns Nothing.
	''' </summary>
	Private ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
		Get

			If moChildren Is Nothing Then
				moChildren = Nothing
			End If

			Return moChildren

		End Get
	End Property

	Private ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
		Get

			If miCurrRow = dvData.Count Then
				Return True
			Else
				Return False
			End If

		End Get
	End Property

	Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
		Get
			Return dvData.Item(miCurrRow).Item("ID")
		End Get
	End Property

	Private Sub MoveFirst() Implements IBrowsable.MoveFirst
		miCurrRow = 0
	End Sub

	Private Sub MoveLast() Implements IBrowsable.MoveLast
		miCurrRow = dvData.Count - 1
	End Sub

	Private Sub MoveNext() Implements IBrowsable.MoveNext
		miCurrRow = miCurrRow + 1
	End Sub

	Private Sub MovePrevious() Implements IBrowsable.MovePrevious
		miCurrRow = miCurrRow - 1
	End Sub

	Private ReadOnly Property Name() As String Implements IBrowsable.Name
		Get
			Return dvData.Item(miCurrRow).Item("Name")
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

	Private Sub Refresh() Implements IBrowsable.Refresh

		Dim current_state As String

		daDataAdapter = New OleDbDataAdapter
		dsDataSet = New DataSet

		If dvData Is Nothing = False Then
			dvData.Dispose()
			dvData = Nothing
		End If

		miCurrRow = 0

		With daDataAdapter

			.SelectCommand = GetLoadCommand

			Try
				.Fill(dsDataSet, "expression")
				dvData = dsDataSet.Tables("expression").DefaultView

			Catch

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

		'  If the user wants to filter the data, then
		'  apply the filter.
		If current_state <> "" Then
			dvData.RowFilter = current_state
		End If

	End Sub

	''' <summary>
	''' Clears any row filter so the whole loaded set is scanned, then walks rows from the top. On a
	''' match the cursor stays on that row; with IDs 3, 8, 9, seeking 8 stops at index 1. With no
	''' match it returns False and leaves the cursor on the last row, or at -1 when the view is
	''' empty.
	''' </summary>
	Private Function SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek

		dvData.RowFilter = ""
		miCurrRow = -1

		Dim blnFound As Boolean
		blnFound = False

		While blnFound = False And miCurrRow < dvData.Count - 1
			miCurrRow = miCurrRow + 1
			If dvData.Item(miCurrRow).Item("ID") = ID Then
				blnFound = True
			End If
		End While

		Return blnFound

	End Function

	''' <summary>
	''' Expression id that GetLoadCommand filters on; -1, set by InitObjects, means no id filter.
	''' </summary>
	Property ThisID() As Integer
		Set(ByVal Value As Integer)
			mlngThisExprID = Value
		End Set
		Get
			Return CInt(mlngThisExprID)
		End Get

	End Property

	ReadOnly Property ExprType() As String
		Get
			Return CStr(dvData.Item(miCurrRow).Item("adType"))
		End Get
	End Property

	''' <summary>
	''' Any nonzero use_dropdown reads as True here, while UseDropDown requires exactly -1, so a
	''' stored 1 gives True here and False there. CBool throws on a null column, which UseDropDown
	''' instead maps to 0.
	''' </summary>
	ReadOnly Property UseLookup() As Boolean
		Get
			Return CBool(dvData.Item(miCurrRow).Item("use_dropdown"))
		End Get
	End Property

	''' <summary>
	''' Values match the numbers stored in is_raw_field, which ExpressionSQLType casts directly.
	''' </summary>
	Enum eExpressionTypes
		eRawField = 1
		eSQLExpr = 0
		eExcelExpr = 2
		ePassThroughParam = 3
	End Enum

	ReadOnly Property ExpressionSQLType() As eExpressionTypes
		Get
			Return CType(dvData.Item(miCurrRow).Item("is_raw_field"), eExpressionTypes)
		End Get
	End Property

	ReadOnly Property LookupType() As Long
		Get
			' A null lookup_type falls back to eDirectContainer.
			Return MapNull(dvData.Item(miCurrRow).Item("lookup_type"), LookupTypesEnum.eDirectContainer)
		End Get
	End Property

	ReadOnly Property Lookup() As String
		Get
			Return MapNull(dvData.Item(miCurrRow).Item("lookup"), "")
		End Get
	End Property

	ReadOnly Property UseDropDown() As Boolean
		Get
			Return (MapNull(dvData.Item(miCurrRow).Item("use_dropdown"), 0) = -1)
		End Get
	End Property

	Private Function CastMe() As Object Implements IBrowsable.CastMe

	End Function
#End Region

	Public Sub New(ByVal ConnectionString As String)
		MyBase.New(ConnectionString)
		InitObjects()
	End Sub

	Public Sub New()
		MyBase.new()
		InitObjects()
	End Sub

	Private Sub InitObjects()

		If IsNothing(GConfig) Then
			GConfig = New CConfiguration(Me.ConnectionString)
		End If

		' -1 means no filter for either id in GetLoadCommand.
		mlngContainerID = -1
		mlngThisExprID = -1

	End Sub

	Private Function GetLoadCommand() As OleDbCommand

		Dim sSQL As String

		sSQL = "SELECT ex.* " & vbNewLine & _
				"FROM expression ex " & vbNewLine

		If mlngContainerID <> -1 Then
			sSQL = sSQL & "WHERE container_id = " & mlngContainerID & vbNewLine
		End If

		If mlngThisExprID <> -1 Then
			' The keyword depends on whether the container clause was written: container 3 and id
			' 7 give WHERE container_id = 3 AND ex.ID = 7, while id 7 alone gives WHERE ex.ID = 7.
			sSQL = sSQL & IIf(mlngContainerID <> -1, " AND ", " WHERE ") & "ex.ID = " & mlngThisExprID & vbNewLine
		End If

		sSQL = sSQL & "ORDER BY name;"

		loadCommand = New OleDbCommand(sSQL, New OleDbConnection(GConfig.SVDConnectionString))
		loadCommand.CommandType = CommandType.Text

		Return loadCommand

	End Function

	ReadOnly Property Source() As String
		Get
			Return CStr(dvData.Item(miCurrRow).Item("source"))
		End Get
	End Property

	Private ReadOnly Property raw_data() As System.Data.DataRowView Implements IBrowsable.raw_data
		Get

			Return dvData.Item(miCurrRow)

		End Get
	End Property

#Region "IBrowsable"

	Private ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
		Get
			Return IIf(dvData.Count = 0, True, False)
		End Get
	End Property

#End Region

	''' <summary>
	''' Splits source on dots and uses the first part as the table and the last as the column. So
	''' "customer.city" yields SELECT DISTINCT customer.city FROM customer ORDER BY customer.city
	''' when blnSupportsDistinct is True. A middle part in "a.b.c" is ignored, and a value without a
	''' dot uses the same word as table and column. Split always returns an array, so the IsArray
	''' branch always runs.
	''' </summary>
	Default ReadOnly Property LookupSQLBaseTable(ByVal blnSupportsDistinct As Boolean) As Object
		Get
			Dim astrSource As Object
			Dim strBaseTable As String
			Dim strBaseColumn As String
			Dim strLookupSQL As String

			astrSource = Split(MapNull(raw_data.Item("Source"), ""), ".")

			If IsArray(astrSource) = True Then
				strBaseTable = CStr(astrSource(LBound(astrSource)))
				strBaseColumn = CStr(astrSource(UBound(astrSource)))

				strLookupSQL = "SELECT " & IIf(blnSupportsDistinct, "DISTINCT ", "") & _
					strBaseTable & "." & strBaseColumn & " " & _
					"FROM " & strBaseTable & " " & _
					"ORDER BY " & strBaseTable & "." & strBaseColumn
			End If

			Return strLookupSQL

		End Get
	End Property

End Class
