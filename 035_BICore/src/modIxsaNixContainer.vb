Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' Adds connections, containers, expressions, reports and report entities to the metadata, and
''' reads samples of a container's source data.
''' </summary>
Module modIxsaNixContainer

    Public Const PROMPT_ENTER_SQL_JOIN As String = "<Enter SQL join here>"
    Public Const SOURCE_CONTAINER_TYPE As String = "source_container_type"

    ''' <summary>
    ''' The container kinds a user may add to a connection, in step with SupportedContTypeDescs.
    ''' </summary>
    Public Function SupportedContTypeIDs() As Integer()
        Return New Integer() {CXLentContainer.eContainerTypes.eTable, CXLentContainer.eContainerTypes.eJoin, CXLentContainer.eContainerTypes.eStoredProc, CXLentContainer.eContainerTypes.eSQLQuery}
    End Function

    Public Function SupportedContTypeDescs() As String()
        Return New String() {GLL("OBJ_TABLE_OR_VIEW"), GLL("OBJ_JOIN"), GLL("OBJ_STORED_PROC"), GLL("OBJ_SQL_QUERY")}
    End Function

    ''' <summary>
    ''' Adds a row to Table from the field names and values and returns its new ID.
    ''' </summary>
    Private Function AddRow(ByVal Table As String, ByVal FieldNames As Object, ByVal Values As Object) As Integer
        Dim rst As Recordset = GData.GetUpdateableRecordset("SELECT * FROM " & Table & " WHERE 1 = 0", Table)
        rst.AddNew()
        For i As Integer = LBound(FieldNames) To UBound(FieldNames)
            rst.Fields(CStr(FieldNames(i))).Value = Values(i)
        Next
        rst.Update()
        Return CInt(GData.GetDataValue("SELECT MAX(id) FROM " & Table))
    End Function

    ''' <summary>
    ''' Adds a connection of the connection type and returns its ID.
    ''' </summary>
    Public Function CreateConnections(ByVal oConTyp As Object, ByVal Name As String, ByVal UID As String, ByVal PWD As String, ByVal Catalog As String, ByVal Server As String, Optional ByVal IsPVSAutoConnect As Integer = 0) As Integer
        Return AddRow("connection_info", New Object() {"name", "connection_type_id", "uid", "pwd", "catalog", "server", "is_pvs_auto_connect"}, _
                      New Object() {Name, oConTyp.ID, UID, PWD, Catalog, Server, IsPVSAutoConnect})
    End Function

    ''' <summary>
    ''' Adds an empty container of the type under the connection; with OpenForEdit the new
    ''' container is shown in the property editor. Returns the new ID (Success tells the caller).
    ''' </summary>
    Public Function CreateBlankContainer(ByVal oCon As Object, ByVal Name As String, ByVal ContainerType As CXLentContainer.eContainerTypes, ByVal Source As String, ByVal OpenForEdit As Boolean, Optional ByRef Success As Boolean = False) As Integer
        If Source = "" And ContainerType = CXLentContainer.eContainerTypes.eJoin Then Source = PROMPT_ENTER_SQL_JOIN
        CreateBlankContainer = AddRow("container", New Object() {"name", "connection_info_id", "source", "is_join", "direct"}, _
                                      New Object() {Name, oCon.ID, Source, CInt(ContainerType), 0})
        Success = CreateBlankContainer > 0
    End Function

    ''' <summary>
    ''' Adds a container for each schema row from the current one (TABLE_NAME, TABLE_TYPE); with
    ''' AddBulk each gets a raw field expression for every column of its source.
    ''' </summary>
    Public Function CreateContainers(ByVal oCon As PLLIB.IBrowsable, ByVal oSchema As PLLIB.IBrowsable, ByVal SQLStandardID As Object, ByVal AddBulk As Boolean) As Boolean
        Dim lngID As Integer
        Do While Not oSchema.EOF
            Dim strName As String = CStr(oSchema.RawData.Fields("TABLE_NAME").Value)
            Dim blnView As Boolean = UCase(CStr(MapNull(oSchema.RawData.Fields("TABLE_TYPE").Value, ""))) = "VIEW"
            lngID = CreateBlankContainer(oCon, strName, IIf(blnView, CXLentContainer.eContainerTypes.eView, CXLentContainer.eContainerTypes.eTable), strName, False)
            If AddBulk Then
                Dim rst As Recordset = GetDataSample(XCast.CastXCon(oCon).ConnectionString, strName, "*", 0, False, -1, False, False, True, CursorLocationEnum.adUseClient, Nothing, -1, -2)
                For Each fld As Field In rst.Fields
                    modIxsaNixExpr.CreateExpressionSingle(lngID, fld.Name, fld.Name, modIxsaNixExpr.eExpressionTypes.eRawField)
                Next
            End If
            oSchema.MoveNext()
        Loop
        Return lngID > 0
    End Function

    ''' <summary>
    ''' Adds a raw field expression to the container for each selected field row from the current
    ''' one (the field's name is its source).
    ''' </summary>
    Public Function CreateExpressions(ByVal oContainer As Object, ByVal oFields As PLLIB.IBrowsable, ByVal IsQuery As Boolean) As Boolean
        Dim blnAdded As Boolean
        Do While Not oFields.EOF
            Dim strName As String = CStr(oFields.RawData.Fields(1).Value)
            modIxsaNixExpr.CreateExpressionSingle(oContainer.ID, strName, strName, modIxsaNixExpr.eExpressionTypes.eRawField, True, Not IsQuery, Not IsQuery, Not IsQuery, Not IsQuery, Not IsQuery)
            blnAdded = True
            oFields.MoveNext()
        Loop
        Return blnAdded
    End Function

    ''' <summary>
    ''' Adds a report to the folder and returns its ID.
    ''' </summary>
    Public Function CreateReport(ByVal oGroup As Object, ByVal Name As String, ByVal IsConsolidation As Boolean, ByVal CubeFile As String) As Integer
        CreateReport = AddRow("report", New Object() {"name", "consolidator", "cube_file", "locked"}, New Object() {Name, CInt(IsConsolidation), CubeFile, 0})
        AssignToGroup(oGroup.ID, CreateReport, IIf(eLaunchMode = eRunMode.eOLAP, CXLentGroup.enumGroupEntities.eOLAPDef, CXLentGroup.enumGroupEntities.eReport))
    End Function

    Public Sub AssignToGroup(ByVal GroupID As Integer, ByVal MemberID As Integer, ByVal MemberType As CXLentGroup.enumGroupEntities)
        AddRow("group_detail", New Object() {"group_id", "member_id", "member_type"}, New Object() {GroupID, MemberID, CInt(MemberType)})
    End Sub

    Public Sub RemoveGroupAssignment(ByVal GroupDetailID As Integer)
        Dim cmd As New Command
        cmd.ActiveConnection = GData.Connection
        cmd.CommandText = "DELETE FROM group_detail WHERE id = ?"
        cmd.Parameters.Append(cmd.CreateParameter("id", DataTypeEnum.adInteger, ParameterDirectionEnum.adParamInput, 4, GroupDetailID))
        cmd.Execute()
    End Sub

    ''' <summary>
    ''' Adds a report entity of the group type to the report for each browsed row from the current
    ''' one, numbered after the report's last. Returns the last new ID (0 when none).
    ''' </summary>
    Public Function CreateReportExpressions(ByVal oBrowse As PLLIB.IBrowsable, ByVal GroupType As modMetaData.enumRptEntityGroups, ByVal ReportID As Integer, ByVal OperatorID As Object, ByVal Comparator As Object, ByVal Aggregator As Object, ByVal Name As String) As Integer
        Dim lngSeq As Integer = CInt(MapNull(GData.GetDataValue("SELECT MAX(sequence_id) FROM report_entity WHERE report_id = " & CStr(ReportID)), 0))
        Dim strComparator As Object = IIf(IsArray(Comparator), Nothing, Comparator)
        If IsArray(Comparator) Then strComparator = Join(Comparator, ",")
        Do While Not oBrowse.EOF
            lngSeq = lngSeq + 1
            CreateReportExpressions = AddRow("report_entity", _
                New Object() {"name", "report_id", "entity_id", "report_entity_type_id", "sequence_id", "operator_id", "comparator", "aggregator"}, _
                New Object() {IIf(Name > "", Name, oBrowse.RawData.Fields("name").Value), ReportID, oBrowse.RawData.Fields("id").Value, CInt(GroupType), lngSeq, _
                              IIf(IsNothing(OperatorID), DBNull.Value, OperatorID), IIf(IsNothing(strComparator), DBNull.Value, strComparator), IIf(IsNothing(Aggregator), DBNull.Value, Aggregator)})
            oBrowse.MoveNext()
        Loop
    End Function

    ''' <summary>
    ''' Opens a sample of a source: SampleSize rows (all when -1) of the selection from a table,
    ''' view, SQL query, or the rows of a stored procedure.
    ''' </summary>
    Public Function GetDataSample(ByVal ConnectionString As String, ByVal Source As String, ByVal Selection As String, ByVal SampleSize As Integer, _
                                  ByVal IsStoredProc As Boolean, ByVal QueryGovernorLimit As Integer, ByVal IsPVSAutoConnect As Boolean, ByVal IsSQLQuery As Boolean, _
                                  ByVal DisableSQLParse As Object, ByVal CursorLocation As CursorLocationEnum, ByVal SQLPlanner As Object, _
                                  ByVal ConnectionTypeID As Integer, ByVal IsolationLevel As Integer) As Recordset
        Dim oData As New CData
        oData.ConnectionString = ConnectionString
        If IsolationLevel <> -2 Then oData.IsolationLevel = IsolationLevel
        Dim strSQL As String
        If IsStoredProc Then
            strSQL = "EXEC " & Source
        ElseIf Trim(Selection) = "" Then
            strSQL = Source
        ElseIf IsSQLQuery Or InStr(Source, " ") > 0 Then
            strSQL = "SELECT " & Selection & " FROM (" & Source & ") sample_source"
        Else
            strSQL = "SELECT " & Selection & " FROM " & Source
        End If
        Dim rst As New Recordset
        rst.CursorLocation = CursorLocation
        If SampleSize >= 0 Then rst.MaxRecords = SampleSize
        rst.Open(strSQL, oData.Connection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly)
        Return rst
    End Function

    ''' <summary>
    ''' Shows the rows of a recordset (up to SampleSize when above 0) in the data window.
    ''' </summary>
    Public Sub ShowSampleData(ByVal Data As Object, ByVal Title As String, ByVal SampleSize As Integer, ByVal AutoRowKey As Boolean, _
                              Optional ByVal ExtraTitles As Object = Nothing, Optional ByVal Maximise As Boolean = False, Optional ByVal Width As Integer = -1)
        Dim rst As Recordset = Data
        Dim vntHeadings(rst.Fields.Count - 1) As Object
        For i As Integer = 0 To rst.Fields.Count - 1
            vntHeadings(i) = rst.Fields(i).Name
        Next
        If IsArray(ExtraTitles) Then Title = Title & " : " & Join(ExtraTitles, ", ")
        If rst.EOF And rst.BOF Then
            MsgBox(GLL("NO_DATA_RETURNED"), MsgBoxStyle.Information, Title)
            Exit Sub
        End If
        Dim vntRows As Object = rst.GetRows(IIf(SampleSize > 0, SampleSize, -1))
        ShowArrayData(vntRows, Title, vntHeadings, AutoRowKey, Width, -1, IIf(Maximise, FormWindowState.Maximized, FormWindowState.Normal))
    End Sub

End Module
