' Loads report_entity rows for one report, and optionally for one entity group, into a DataView
' and walks them with a row cursor through IBrowsable. Refresh builds the query with
' GetLoadCommand from the Parent group's current ID and from ReportID, fills a new DataSet and
' replaces the view. Every other member reads the row at miCurrRow, so Refresh must run before any
' of them. ByReport, Sort and SSeek reshape that same view and reset or move the cursor.
' OperatorName, ParameterType, UseLookup and IsDate resolve the current row's operator_id or
' entity_id through COperator and CExpr lookups.
Option Strict Off
Option Explicit On

Imports GARMEFEN.modCommonExtensions
Imports System.Data.OleDb

Friend Class CRptEntity
	Inherits IPassesInConnectionString
	Implements IBrowsable
	
	Private daDataAdapter As OleDbDataAdapter
	Private dsDataSet As DataSet
	Private dvData As DataView
	''' <summary>
	''' Cursor into dvData. It can equal dvData.Count (EOF) or reach -1, and the row readers throw
	''' outside 0 to Count - 1.
	''' </summary>
	Private miCurrRow As Integer
	Private moChildren As IBrowsable
	Private moParent As IBrowsable
	Private mstrFilter As String
	''' <summary>
	''' Zero means GetLoadCommand adds no report clause. It is set through ReportID before Refresh.
	''' </summary>
	Private miReportID As Integer
	
	Enum eAggregators
		eNone = 0
		eMax = 1
		eMin = 2
		eSum = 3
		eAvg = 4
		eCount = 5
	End Enum
	
	Enum eSpecialFiltType
		eNormal = 0
		eColToCol = 1
	End Enum
	
	Private ReadOnly Property Children As IBrowsable Implements IBrowsable.Children
		Get
			
		End Get
	End Property
	
	Private ReadOnly Property EOF As Boolean Implements IBrowsable.EOF
		Get
			' True only when the cursor is exactly at Count. On an empty view the cursor at 0 is
			' already EOF.
			If miCurrRow = dvData.Count Then
				EOF = True
			Else
				EOF = False
			End If
		End Get
	End Property
	
	Private ReadOnly Property ID As Integer Implements IBrowsable.ID
		Get
			ID = dvData.Item(miCurrRow)("ID")
		End Get
	End Property
	
	Private Sub MoveFirst() Implements IBrowsable.MoveFirst
		miCurrRow = 0
	End Sub
	
	Private Sub MoveLast() Implements IBrowsable.MoveLast
		' On an empty view this gives -1, the same position MovePrevious reaches from row 0.
		miCurrRow = dvData.Count - 1
	End Sub
	
	Private Sub MoveNext() Implements IBrowsable.MoveNext
		miCurrRow = miCurrRow + 1
	End Sub
	
	Private Sub MovePrevious() Implements IBrowsable.MovePrevious
		miCurrRow = miCurrRow - 1
	End Sub
	
	Private ReadOnly Property Name As String Implements IBrowsable.Name
		Get
			Name = dvData.Item(miCurrRow)("Name")
		End Get
	End Property
	
	Private Property Parent As IBrowsable Implements IBrowsable.Parent
		Get
			Parent = moParent
		End Get
		Set(value As IBrowsable)
			moParent = value
		End Set
	End Property
	
	Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
		
        Dim thisFieldFilter As String
        ' A new adapter is created on each call because the Finally below disposes it.
        daDataAdapter = New OleDbDataAdapter
		If Not dvData Is Nothing Then
			' The old view's row filter, sort and position are dropped, so callers must apply
			' ByReport or Sort again after each Refresh.
			dvData.Dispose()
			dvData = Nothing
		End If
		
        ' If the load throws, the error is logged and dvData is set to an empty view.
        miCurrRow = 0
		With daDataAdapter
			Try
				.SelectCommand = GetLoadCommand()
				dsDataSet = New System.Data.DataSet()
				' Fill opens the closed connection itself and closes it afterwards, so nothing
				' here opens it.
				.Fill(dsDataSet, "entity")
				With dsDataSet.Tables("entity")
					dvData = .DefaultView
				End With
			Catch ex As Exception
				LogEvent("RptEntity_Refresh - " & ex.Message, "Error")
				' An empty table keeps NoData True and EOF True at row 0, so dvData is never left
				' as Nothing.
				dvData = New DataView(New DataTable("entity"))
			Finally
				'UPGRADE_NOTE: Object .SelectCommand may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.9/commoner/redir/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
				If Not .SelectCommand Is Nothing Then
					If Not .SelectCommand.Connection Is Nothing Then
						' GetLoadCommand created this connection for this command alone, so it is
						' disposed along with the command.
						.SelectCommand.Connection.dispose()
					End If
					.SelectCommand.dispose()
				End If
				.dispose()
			End Try
		End With
		If thisFieldFilter <> "" Then
            dvData.RowFilter = thisFieldFilter
		End If
	End Sub
	
	Private Function SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek
		
        Dim blnFound As Boolean

        ' Clears any ByReport filter first, so after the search the cursor indexes the full
        ' unfiltered view.
        dvData.RowFilter = ""
		miCurrRow = -1
		blnFound = False
		' Linear scan from row 0. On a match the cursor stays on that row. On a miss it ends at
		' Count - 1 and False is returned. For example, ids 5, 8 and 9, seeking 8, leave miCurrRow
		' at 1.
		Do While Not blnFound And miCurrRow < dvData.Count - 1
			miCurrRow = miCurrRow + 1
			If dvData.Item(miCurrRow)("id") = ID Then
				blnFound = True
			End If
		Loop 
		SSeek = blnFound
	End Function
	
	Public ReadOnly Property Comparator As String
		Get
			
			Dim objSystemVariable As Object
			' A new COM object is created on every read, even when the value has no @.
			objSystemVariable = CreateObject(CLSID_SYSVAR_TOOL)
			
			' A value containing @ is passed with 1 to the system-variable object's Value, and
			' that result is returned. Other values pass through unchanged, and null reads as "".
			If InStr(MapNull(dvData.Item(miCurrRow)("Comparator"), ""), "@") Then
				Comparator = objSystemVariable.Value(MapNull(dvData.Item(miCurrRow)("Comparator"), ""), 1)
			Else
				Comparator = MapNull(dvData.Item(miCurrRow)("Comparator"), "")
			End If
		End Get
	End Property
	
	Public ReadOnly Property OperatorName As String
		Get
			' A Static local in an instance member, so each CRptEntity loads its COperator list
			' once, on first use, and reuses it for later rows.
			Static moOperator As IBrowsable
			
			If moOperator Is Nothing Then
				moOperator = New COperator
				moOperator.Refresh()
			End If
			' operator_id must match a COperator row for Name to belong to this entity. A null or
			' unmatched operator_id gives "".
			Dim lvOperatorID As Object = dvData.Item(miCurrRow)("operator_id")
			If Not IsDBNull(lvOperatorID) AndAlso moOperator.SSeek(lvOperatorID) Then
				OperatorName = moOperator.Name
			Else
				OperatorName = ""
			End If
		End Get
	End Property
	
	Public ReadOnly Property OperatorID As Integer
		Get
			' A null operator_id reads as 0.
			OperatorID = MapNull(dvData.Item(miCurrRow)("operator_id"), 0)
		End Get
	End Property
	
	Public WriteOnly Property ReportID As Integer
		Set(value As Integer)
			' Only stored here. It takes effect at the next Refresh.
			miReportID = value
		End Set
	End Property
	
	Private Function CastMe() As Object Implements IBrowsable.CastMe
		Dim loICast As ICast
		loICast = New ICast
		CastMe = loICast.CastXRptEntity(Me)
	End Function
	
	Public ReadOnly Property ParameterType As String
		Get
			
			Dim lobjExpr As CExpr
			Dim loIBrowsable As IBrowsable
			Dim loICast As ICast
			' Each read builds and refreshes a new CExpr for the current row's entity_id, so the
			' lookup runs on every call.
			lobjExpr = New CExpr(ConnectionString)
			lobjExpr.ThisID = dvData.Item(miCurrRow)("entity_id")
			loICast = New ICast
			loIBrowsable = loICast.CastXBrowsable(lobjExpr)
			loIBrowsable.Refresh()
			ParameterType = lobjExpr.ExprType
		End Get
	End Property
	
	Public ReadOnly Property IsDate As Boolean
		Get
			' True when the expression type of the current row's entity is in TreatAsDates. It
			' runs ParameterType's full lookup on each read.
			IsDate = IsIn(TreatAsDates(), ParameterType)
		End Get
	End Property
	
	Public Sub New(ConnectionString As String)
		MyBase.New(ConnectionString)
		InitObjects()
	End Sub
	
	Sub New()
		InitObjects()
	End Sub
	
	Private Sub InitObjects()
		' GConfig is shared and created only by the first instance that finds it missing. With the
		' parameterless constructor, it gets the base class's empty default connection string.
		If IsNothing(GConfig) Then
			GConfig = New CConfiguration(ConnectionString)
		End If
	End Sub
	
	Public Sub ByReport(ByVal iReportID As Integer)
		miCurrRow = 0
		' Requires an earlier Refresh. It replaces any previous filter and puts the cursor back on
		' the first matching row.
		dvData.RowFilter = "report_id = " & iReportID
	End Sub
	
	Public ReadOnly Property UseLookup As Boolean
		Get
			
			Dim lobjExpr As CExpr
			Dim loIBrowsable As IBrowsable
			Dim loICast As ICast
			lobjExpr = New CExpr(ConnectionString)
			lobjExpr.ThisID = dvData.Item(miCurrRow)("entity_id")
			loICast = New ICast
			loIBrowsable = loICast.CastXBrowsable(lobjExpr)
			loIBrowsable.Refresh()
			UseLookup = lobjExpr.UseLookup
		End Get
		
	End Property
	
	Private ReadOnly Property raw_data As DataRowView Implements IBrowsable.raw_data
		Get
			
			raw_data = dvData.Item(miCurrRow)
		End Get
	End Property
	
	Private ReadOnly Property NoData As Boolean Implements IBrowsable.NoData
		Get
			' Counts rows after any row filter, so a filter that matches nothing also gives True.
			NoData = IIf(dvData.Count = 0, True, False)
		End Get
	End Property
	
	Public Function CastBrowsable() As IBrowsable
		Dim loICast As ICast
		loICast = New ICast
		CastBrowsable = loICast.CastXBrowsable(Me)
	End Function
	
	''' <summary>
	''' Holds the last load command built. Refresh disposes it, with its connection, in its Finally.
	''' </summary>
	Private loadCommand As OleDbCommand
	Private lookupCommand As OleDbCommand

    Private Function GetLoadCommand() As OleDbCommand
        Dim strSQL As String
        Dim blnGrpParent As Boolean

        ' In the UNION half, entity_order takes the sequence of the type 9 row that pulled the row
        ' in, not the row's own sequence.
        strSQL = "SELECT re.*, re.sequence_id as entity_order " & vbNewLine
        strSQL = strSQL & "FROM report_entity re" & vbNewLine
        If Not Parent Is Nothing Then
            ' Only a CRptEntityGrp parent restricts the entity type, and it uses the ID of that
            ' group's current row.
            If TypeOf Parent Is CRptEntityGrp Then
                strSQL = strSQL & "WHERE report_entity_type_id = " & Parent.ID & vbNewLine
                blnGrpParent = True
            End If
        End If

        ' This clause starts with AND after the CRptEntityGrp WHERE above, and with WHERE otherwise.
        If miReportID <> 0 Then
            strSQL = strSQL & IIf(blnGrpParent, "AND", "WHERE") & " report_id=" & miReportID & vbNewLine
            strSQL = strSQL & "UNION ALL" & vbNewLine
            strSQL = strSQL & "SELECT re2.*, re.sequence_id as entity_order" & vbNewLine
            ' Adds the rows whose report_id equals the entity_id of a type 9 entity in this
            ' report, narrowed to the same group type when there is one. For example, ReportID 42
            ' under group 3 yields "WHERE report_entity_type_id = 3 AND report_id=42 UNION ALL ...
            ' WHERE re.report_entity_type_id=9 and re.report_id = 42 and re2.report_entity_type_id
            ' = 3".
            strSQL = strSQL & "FROM report_entity re INNER JOIN report_entity re2 ON re.entity_id = re2.report_id" & vbNewLine
            strSQL = strSQL & "WHERE re.report_entity_type_id=" & 9 & " and re.report_id = " & miReportID
            If Not Parent Is Nothing Then
                If TypeOf Parent Is CRptEntityGrp Then
                    strSQL = strSQL & " and re2.report_entity_type_id = " & Parent.ID
                End If
            End If
            strSQL = strSQL & vbNewLine
        End If
        strSQL = strSQL & "ORDER BY re.report_id, re.report_entity_type_id, re.sequence_id" & vbNewLine
        strSQL = strSQL & ";" & vbNewLine

        ' The connection string comes from GConfig, not from this object's ConnectionString.
        loadCommand = New OleDbCommand(strSQL, New OleDbConnection(GConfig.SVDConnectionString))
        loadCommand.CommandType = CommandType.Text
        GetLoadCommand = loadCommand
    End Function
	
	Public WriteOnly Property Sort As String
		Set(Value As String)
			' Requires an earlier Refresh and is lost at the next one, because Refresh replaces
			' dvData.
			dvData.Sort = Value
		End Set
	End Property
	
End Class
