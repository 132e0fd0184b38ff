Option Strict Off
Option Explicit On

Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.OleDb.OleDbCommand
Imports System.Data.OleDb.OleDbParameter
Imports GARMEFEN.modAdmin
Imports GARMEFEN.modMetaDataEnum
Imports GARMEFEN.modCommonExtensions


Friend Class CReport
    Inherits IPassesInConnectionString
    Implements IBrowsable
    Private daDataAdapter As OleDbDataAdapter
    Private dsDataSet As DataSet
    Private dvData As DataView
    Private miCurrRow As Integer
    Private moChildren As IBrowsable
    Private moParent As IBrowsable
    Private mstrFilter As String

    'Commands to look up properties
    Private loadCommand As OleDbCommand
    Private connectionCommand As OleDbCommand
    Private connectionTypeCommand As OleDbCommand
    Private containerCommand As OleDbCommand

    Private mblnOverRideHiddenFlag As Boolean
    Private mlngLoginID As Long
    Private mblnUseSecurity As Boolean

    Public Enum eReportPublishedStatus
        eNormalPStatus = 0
        eHiddenPStatus = -1
    End Enum

    Private ReadOnly Property Children() As IBrowsable Implements IBrowsable.Children
        Get
            If moChildren Is Nothing Then
                moChildren = New CRptEntityGrp
            End If
            moChildren.Parent = Me
            Children = moChildren
        End Get
    End Property

    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        daDataAdapter = New OleDb.OleDbDataAdapter
        If Not (dvData Is Nothing) Then
            dvData.Dispose()
            dvData = Nothing
        End If
        miCurrRow = 0

        With daDataAdapter
            Try
                .SelectCommand = GetLoadCommand()
                dsDataSet = New DataSet
                .Fill(dsDataSet, "report")
                Dim tblReports As DataTable = dsDataSet.Tables("report")

                'Security to remove all reports that the current user is denied ACCESS or active OPEN to
                If GConfig.SecureMode Then
                    'Check that the CSAAS server is up before checking access
                    Dim uSecurity As CSecurity
                    uSecurity = New CSecurity(ConnectionString)
                    If uSecurity.CheckSecurityOn Then
                        If mblnUseSecurity Then
                            RemoveDeniedReports(mlngLoginID)
                        End If
                    End If
                End If

                dvData = tblReports.DefaultView

            Catch oExcept As Exception
                Throw oExcept

            Finally
                'Dispose of the OleDb objects
                If .SelectCommand IsNot Nothing Then
                    If .SelectCommand.Connection IsNot Nothing Then .SelectCommand.Connection.Dispose()
                    .SelectCommand.Dispose()
                End If
                .Dispose()
            End Try
        End With
        If mstrFilter > "" Then dvData.RowFilter = mstrFilter
    End Sub

    Public Sub RemoveDeniedReports(ByVal LogId As Integer)
        'DESC: removes reports that LogId cannot access
        'NOTE: Remove the rows in reverse order - otherwise it messes up as the rows are renumbered if you remove in forwards order
        Dim oSecurity As Object
        Dim cllActions As Object

        Try
            Dim eActions(1) As eSecuredActions

            eActions(0) = eSecuredActions.ReportAll
            eActions(1) = eSecuredActions.ReportUse

            oSecurity = CreateObject("ALWrapper.cGeneral")
            cllActions = oSecurity.GetPLSEC

            'Initialise
            cllActions.Initialise(GConfig.SVDConnectionString, LogId, eMetaDataObjectType.Report)

            Dim riw As Integer
            Dim drReport As DataRow
            For riw = (dsDataSet.Tables(0).Rows.Count - 1) To 0 Step -1
                drReport = dsDataSet.Tables(0).Rows(riw)
                ' Determine if it's permitted
                Try
                    ' Errors if the user is not permitted or is NOT logged in
                    cllActions.AssertPermittedOCE(drReport("id"), eActions)
                Catch oExcept As Exception
                    'Remove the report from the collection
                    drReport.Delete()
                End Try
            Next riw

            'clear up
            drReport = Nothing
            cllActions = Nothing

        Catch oExcept As Exception
            Throw oExcept
        Finally
            ReleaseCOMObject(cllActions)
            ReleaseCOMObject(oSecurity)
            GC.Collect()
        End Try
    End Sub

    Private Function IBrowsable_SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek
        'locate the record by the ID in the full list
        dvData.RowFilter = ""
        miCurrRow = -1
        Dim blnFound As Boolean = False

        Do While Not blnFound And miCurrRow < dvData.Count - 1
            miCurrRow += 1
            If dvData.Item(miCurrRow).Item("ID") = ID Then
                blnFound = True
            End If
        Loop

        Return blnFound

    End Function


    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            If miCurrRow = dvData.Count Then
                IBrowsable_EOF = True
            Else
                IBrowsable_EOF = False
            End If
        End Get
    End Property
    Private Property Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ID = dvData.Item(miCurrRow).Item("ID")
        End Get
    End Property

    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        miCurrRow = 0
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        miCurrRow = dvData.Count - 1
    End Sub

    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        miCurrRow = miCurrRow + 1
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
        miCurrRow = miCurrRow - 1
    End Sub

    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            IBrowsable_Name = dvData.Item(miCurrRow).Item("Name")
        End Get
    End Property
    Public WriteOnly Property Filter() As String
        Set(ByVal Value As String)
            mstrFilter = Value
        End Set
    End Property

    Private Function IBrowsable_CastMe() As Object Implements IBrowsable.CastMe
        Dim oICast As New ICast

        IBrowsable_CastMe = oICast.CastXReport(Me)
    End Function

    Public ReadOnly Property MyConnection() As IBrowsable
        Get
            Dim lngMyCon As Integer
            Dim lngMyContainer As Integer

            'connection Name can be got from container name
            daDataAdapter = New OleDb.OleDbDataAdapter
            With daDataAdapter
                Try
                    'Execute the call to get the container we need
                    .SelectCommand = GetContainerCommand()

                    .SelectCommand.Connection.Open()

                    lngMyContainer = .SelectCommand.ExecuteScalar()

                    .SelectCommand.Connection.Close()

                    'Execute the call to get the connection we need
                    .SelectCommand = GetConnectionCommand(lngMyContainer)

                    .SelectCommand.Connection.Open()

                    lngMyCon = .SelectCommand.ExecuteScalar

                    .SelectCommand.Connection.Close()

                Finally
                    'Dispose of the OleDb objects
                    If .SelectCommand IsNot Nothing Then
                        If .SelectCommand.Connection IsNot Nothing Then .SelectCommand.Connection.Dispose()
                        .SelectCommand.Dispose()
                    End If
                    .Dispose()
                End Try
            End With
            'Refresh the Connection Name item
            Dim oCon As New CCon(ConnectionString)
            With oCon
                .ThisConnection = lngMyCon
                CType(oCon, IBrowsable).Refresh()
            End With
            MyConnection = oCon
        End Get
    End Property


    Public ReadOnly Property MyConnectionType() As IBrowsable
        Get
            Dim lngMyCon As Integer
            Dim lngMyContainer As Integer
            Dim lngMyConType As Integer

            'connection Name can be got from container name
            daDataAdapter = New OleDb.OleDbDataAdapter
            With daDataAdapter
                Try
                    'Execute the call to get the container we need
                    .SelectCommand = GetContainerCommand()

                    .SelectCommand.Connection.Open()

                    lngMyContainer = .SelectCommand.ExecuteScalar()

                    .SelectCommand.Connection.Close()

                    'Execute the call to get the connection we need
                    .SelectCommand = GetConnectionCommand(lngMyContainer)

                    .SelectCommand.Connection.Open()

                    lngMyCon = .SelectCommand.ExecuteScalar

                    .SelectCommand.Connection.Close()

                    'Execute the call to get the connection type we need
                    .SelectCommand = GetConnectionTypeCommand(lngMyCon)

                    .SelectCommand.Connection.Open()

                    lngMyConType = .SelectCommand.ExecuteScalar

                    .SelectCommand.Connection.Close()

                Finally
                    'Dispose of the OleDb objects
                    If .SelectCommand IsNot Nothing Then
                        If .SelectCommand.Connection IsNot Nothing Then .SelectCommand.Connection.Dispose()
                        .SelectCommand.Dispose()
                    End If
                    .Dispose()
                End Try
            End With
            'Refresh the Connection Type item
            Dim oConType As New CConType(ConnectionString)
            With oConType
                .ThisConnectionType = lngMyConType
                CType(oConType, IBrowsable).Refresh()
            End With
            MyConnectionType = oConType
        End Get
    End Property

    Public ReadOnly Property MyContainer() As IBrowsable
        Get
            Dim lngMyContainer As Integer
            Dim lngContainer(0) As Integer

            daDataAdapter = New OleDbDataAdapter
            With daDataAdapter
                Try
                    'Execute the call to get the container we need
                    .SelectCommand = GetContainerCommand()

                    .SelectCommand.Connection.Open()

                    lngMyContainer = .SelectCommand.ExecuteScalar()

                    .SelectCommand.Connection.Close()

                Finally
                    'Dispose of the OleDb objects
                    If .SelectCommand IsNot Nothing Then
                        If .SelectCommand.Connection IsNot Nothing Then .SelectCommand.Connection.Dispose()
                        .SelectCommand.Dispose()
                    End If
                    .Dispose()
                End Try
            End With

            lngContainer(0) = lngMyContainer
            'Refresh the Container item
            Dim oContainer As New CContainer(ConnectionString)
            With oContainer
                CType(oContainer, IBrowsable).Refresh()
                .IsInFilter("ID", lngContainer)
            End With
            MyContainer = oContainer
        End Get
    End Property

    'this function runs a report and returns a request id
    Public Function RunReport(ByVal iReportID As Integer, ByVal strUserName As String, _
        ByVal strPassword As String, ByVal iFileFormat As Integer, _
        ByVal strParams As String, ByVal strExternalDataFile As String) As Integer

        Dim iRequestNum As Integer
        Dim astrTables(,) As Object
        ReDim astrTables(2, 0)

        Dim ParamCMD As String
        Dim sReportName As String

        Dim rep As New CSAASReport(ConnectionString)
        If rep.GetByID(iReportID) Then
            sReportName = rep.Name & "_" & Format(Now(), "yyyyMMdd_hh_mm_ss_fff")
        Else
            sReportName = "UNKNOWN_" & Format(Now(), "yyyyMMdd_hh_mm_ss_fff")
        End If

        ParamCMD = strParams

        'log the request so that the job system picks it up and runs it
        iRequestNum = LogReportRequest(iReportID, sReportName, Now, Now, _
            strUserName, strPassword, iFileFormat, ParamCMD, strExternalDataFile)

        'Return the request number
        RunReport = iRequestNum

    End Function


    Private Sub RunReportVIAdotNet()

    End Sub

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New(ConnectionString)
        InitObjects()
    End Sub
    Public Sub New()
        InitObjects()
    End Sub

    Private Sub InitObjects()
        If IsNothing(GConfig) Then
            GConfig = New CConfiguration(ConnectionString)
        End If
        mlngLoginID = -1
    End Sub

    Private Function WrapParam(ByVal ParamVals As Object, ByVal TType As Long) As Object
        'DESC: Takes an a,b,c array from a multiselect parameter and converts it to
        ' 'a','b','c' for inclusion into an db statement

        'Get the wrapper for this data type
        Dim sWrapper As String = GetDataTypeAttribute(CType(TType, OleDbType), "WRAPPER", "")
        'Wrap with wrapper
        Dim b As String
        b = CStr(ParamVals)
        b = Replace(b, ",", sWrapper & "," & sWrapper)
        b = sWrapper & b & sWrapper

        WrapParam = b
    End Function


    Private Function GetParamValues(ByVal strParams As String) As String
        Dim f As CRptEntity
        Dim i As Integer
        Dim lngParamID As Integer
        Dim strParamVal As String
        Dim oICast As New ICast
        Dim paramVals(2, 0) As Object
        Dim arrParams() As String
        Dim arrPosVal() As String
        Dim strVals As String


        strVals = ""
        f = New CRptEntity(ConnectionString)

        ' Check if entity already exists in the list of params
        With oICast
            .CastXBrowsable(f).Refresh()
        End With

        'Split string based on parameter separator (";")
        arrParams = Split(strParams, ";")
        ReDim paramVals(2, arrParams.GetUpperBound(0))

        For i = arrParams.GetLowerBound(0) To arrParams.GetUpperBound(0)
            'Get the parameter ID

            arrPosVal = Split(arrParams(i), ":")
            lngParamID = arrPosVal(0)
            strParamVal = arrPosVal(1)

            'Seek that on the list of Entity children
            With oICast
                .CastXBrowsable(f).SSeek(lngParamID)
            End With
            With oICast
                paramVals(0, i) = "{PARAM:" & .CastXBrowsable(f).Name & "}{/PARAM:" & .CastXBrowsable(f).Name & "}"
            End With
            paramVals(1, i) = strParamVal
            paramVals(2, i) = oICast.CastXBrowsable(f).Name


            If f.OperatorID = 17 Or f.OperatorID = 18 Then
                paramVals(1, i) = Replace(paramVals(1, i), "'", "''")
                paramVals(1, i) = WrapParam(paramVals(1, i), f.ParameterType)
            End If
        Next

        If IsArray(paramVals) Then
            strVals = strVals & " -P"
            For i = LBound(paramVals, 2) To UBound(paramVals, 2)
                strVals = strVals & paramVals(0, i) & "[_]"
                strVals = strVals & paramVals(1, i) & "[_]"
                strVals = strVals & paramVals(2, i)

                If i <> UBound(paramVals, 2) Then
                    strVals = strVals & "~~"
                End If
            Next i
        End If


        GetParamValues = strVals

        oICast = Nothing

    End Function

    Private Function GetLoadCommand() As OleDb.OleDbCommand
        Dim strSQL As String

        'Start off the sql statement with the fields we want
        strSQL = "SELECT " & vbNewLine & _
            "rp.ID, " & vbNewLine & _
            "rp.name, " & vbNewLine & _
            "rp.Description, " & vbNewLine & _
            "rp.published, " & vbNewLine & _
            "rp.output_template, " & vbNewLine & _
            "rp.distinct_rows, " & vbNewLine & _
            "rp.auto_format_sheet_1, " & vbNewLine & _
            "rp.params_to_sheet_2, " & vbNewLine & _
            "rp.hide_sheet_1, " & vbNewLine & _
            "rp.protect_book, " & vbNewLine & _
            "rp.retain_run_instances, " & vbNewLine & _
            "rp.instance_audit, " & vbNewLine & _
            "rp.locked, " & vbNewLine & _
            "rp.add_dt_stamp, " & vbNewLine & _
            "rp.mod_dt_stamp "
        strSQL = strSQL & ", " & vbNewLine & "rp.post_macros "

        'Return Output_to field
        strSQL = strSQL & ", " & vbNewLine & "rp.output_to "


        'Return close_on_completion field
        strSQL = strSQL & ", " & vbNewLine & "rp.close_on_completion "

        strSQL = strSQL & ", " & vbNewLine & "rp.consolidator "

        strSQL = strSQL & ", " & vbNewLine & "rp.run_addins "
        strSQL = strSQL & ", " & vbNewLine & "rp.BOOK_PSWD "


        'Folder Management/Group Support
        'If this is inside a folder we need to relate the report table
        'with the group detail table
        If Not moParent Is Nothing Then
            If TypeOf moParent Is CGroup Then
                strSQL = strSQL & ", " & vbNewLine & "gd.id AS gd_id, " & vbNewLine & _
                    "gd.group_id AS gd_group_id, " & vbNewLine & _
                    "gd.member_id AS gd_member_id, " & vbNewLine & _
                    "gd.member_type AS gd_member_type, " & vbNewLine & _
                    "gd.add_dt_stamp AS gd_add_dt_stamp, " & vbNewLine & _
                    "gd.mod_dt_stamp AS gd_mod_dt_stamp " & vbNewLine
                strSQL = strSQL & "FROM report rp" & vbNewLine
                strSQL = strSQL & "INNER JOIN group_detail gd " & vbNewLine & _
                    "ON rp.id = gd.member_id " & vbNewLine & _
                    "WHERE member_type = " & 1 & vbNewLine & _
                    " and rp.published = " & eReportPublishedStatus.eNormalPStatus & " "
            Else
                strSQL = strSQL & "FROM report rp" & vbNewLine
            End If
        Else
            strSQL = strSQL & "FROM report rp" & vbNewLine
        End If

        strSQL = strSQL & "ORDER BY rp.name, rp.id" & vbNewLine & ";" & vbNewLine

        'Initialise the command object
        loadCommand = New OleDb.OleDbCommand(strSQL, New OleDb.OleDbConnection(GConfig.SVDConnectionString))
        loadCommand.CommandType = CommandType.Text

        Return loadCommand
    End Function

    Private Function GetConnectionCommand(ByVal lngMyContainer As Long) As OleDb.OleDbCommand
        Dim strSQL As String

        strSQL = "SELECT connection_info_id FROM [container] WHERE id = " & lngMyContainer

        'Initialise the command object
        connectionCommand = New OleDb.OleDbCommand(strSQL, New OleDb.OleDbConnection(GConfig.SVDConnectionString))
        connectionCommand.CommandType = CommandType.Text

        Return connectionCommand
    End Function

    Private Function GetConnectionTypeCommand(ByVal lngMyConnection As Long) As OleDb.OleDbCommand
        Dim strSQL As String

        strSQL = "SELECT connection_type_id FROM [connection_info] WHERE id = " & lngMyConnection

        'Initialise the command object
        connectionTypeCommand = New OleDb.OleDbCommand(strSQL, New OleDb.OleDbConnection(GConfig.SVDConnectionString))
        connectionTypeCommand.CommandType = CommandType.Text

        Return connectionTypeCommand
    End Function

    Private Function GetContainerCommand() As OleDb.OleDbCommand
        Dim strSQL As String

        strSQL = "SELECT entity_id FROM report_entity " & _
            "WHERE report_id = " & ID & " AND report_entity_type_id = " & 1

        'Initialise the command object
        containerCommand = New OleDb.OleDbCommand(strSQL, New OleDb.OleDbConnection(GConfig.SVDConnectionString))
        containerCommand.CommandType = CommandType.Text

        Return containerCommand
    End Function

    Private Function LogReportRequest(ByVal iReportID As Integer, _
        ByVal strReportName As String, _
        ByVal strTimeLogged As String, _
        ByVal strStartTime As String, _
        ByVal strUser As String, _
        ByVal strPassword As String, _
        ByVal iFileFormat As Integer, _
        ByVal strParamCmd As String, ByVal strExternalDataFile As String) As Integer


        'description: inserts a request for the report
        Dim oReq As CRequest
        oReq = New CRequest(ConnectionString)

        Dim lngRequestId As Integer = oReq.InsertRequest(iReportID, _
        strReportName, strTimeLogged, strStartTime, strUser, strPassword, iFileFormat, _
        strParamCmd, strExternalDataFile)

        LogReportRequest = lngRequestId

    End Function


    Public Sub ByGroup()
        miCurrRow = 0
        dvData.RowFilter = "gd_group_id = " & Me.Parent.ID
    End Sub

    Public Function CastBrowsable() As IBrowsable
        Dim oICast As New ICast
        CastBrowsable = oICast.CastXBrowsable(Me)
    End Function

    Public Function GetLookupSQL(ByVal strFieldSource As String, Optional ByVal UseDistinctClause As Boolean = True, Optional ByVal IgnorePreviousFilters As Boolean = False) As String

        Dim strWhereClause As String
        Dim strSQLString As String
        Dim strSQL As String
        Dim MyConnection As IBrowsable

        MyConnection = Me.MyConnection

        If Not IgnorePreviousFilters Then
            strWhereClause = GetSQL(-1, MyConnection.CastMe.DateFormatMask, MyConnection.CastMe.DateDelimiter, "FILT")
        End If
        strSQLString = GetSQL(-1, MyConnection.CastMe.DateFormatMask, MyConnection.CastMe.DateDelimiter, "FROM")

        'Now we'll have the FROM part, if there is no WHERE clause, the strWhereClause will be ""
        'Next if the where clause is not empty add the WHERE key word

        If Len(Trim(strWhereClause)) > 0 Then
            If Not DoesContainWhereClause(strSQLString) Then
                strWhereClause = "WHERE " & strWhereClause
            Else
                strWhereClause = "AND " & strWhereClause
            End If
        End If

        strSQL = "SELECT " & _
            IIf(UseDistinctClause, "DISTINCT ", "") & _
            strFieldSource & " AS LOOKUP_FLD " & vbNewLine & _
            "FROM " & strSQLString & vbNewLine & _
            strWhereClause & vbNewLine & _
            "ORDER BY " & strFieldSource & ""

        GetLookupSQL = strSQL

    End Function

    Public Function GetSQL(Optional ByVal LimitRows As Long = -1, _
        Optional ByVal DateFormat As String = "", _
        Optional ByVal DateDelimiter As String = "", _
        Optional ByVal ThisClauseOnly As String = "SQL", _
        Optional ByVal SubstituteParams As Boolean = False, _
        Optional ByVal ParamVals As Object = Nothing, _
        Optional ByVal MatchParamIdentifiers As Boolean = True, _
        Optional ByVal SubSysVars As Boolean = True) As String
        'Rewritten for CSS Project #513 to support both stored procedures and SQL queries
        If MyContainer.CastMe.IsStoredProc Or MyContainer.CastMe.IsSQLQuery Then
            'Supports stored procedures / tables input style
            Return GetSQLStoredProc(LimitRows, DateFormat, DateDelimiter, ThisClauseOnly, SubstituteParams, ParamVals, MatchParamIdentifiers, SubSysVars)
        Else
            'Returns the SQL for just this section of the report
            Return GetSQLNormal(LimitRows, DateFormat, DateDelimiter, ThisClauseOnly, SubstituteParams, ParamVals, MatchParamIdentifiers, SubSysVars)
        End If
    End Function

    Public Function GetParameters() As CReportParameter()
        'DESC:Get the report parameters into collection for return
        Dim ovwTmp As DataView
        Dim obj As CReportParameter
        Dim i As Integer
        Dim objUsedEntity As CRptEntity
        Dim objUsedExpr As CExpr

        ovwTmp = modMetaData.GetReportParameters(ID)
        Dim colParams() As CReportParameter

        If Not ovwTmp Is Nothing Then

            For i = 0 To ovwTmp.Count - 1

                obj = New CReportParameter
                With obj
                    .ID = ovwTmp(i)("id")
                    .EntityID = ovwTmp(i)("entity_id")
                    .Name = ovwTmp(i)("name")

                    'Get the expr object for
                    objUsedExpr = New CExpr(ConnectionString)
                    objUsedExpr.ThisID = .EntityID
                    Dim oExprCast As New ICast
                    oExprCast.CastXBrowsable(objUsedExpr).Refresh()

                    'sqlrepresentation
                    If objUsedExpr.ExpressionSQLType = CExpr.eExpressionTypes.eRawField Or
                            objUsedExpr.ExpressionSQLType = CExpr.eExpressionTypes.eSQLExpr Then
                        .SQLRepresentation = "<PARAM:" & .ID & "></PARAM:" & .ID & ">"
                    Else
                        .SQLRepresentation = objUsedExpr.Source

                    End If
                    .SequenceNr = MapNull(ovwTmp(i)("sequence_id"), 0)
                    .OperatorID = MapNull(ovwTmp(i)("operator_id"), 0)
                    .OperatorDesc = MapNull(ovwTmp(i)("operator_desc"), 0)

                    .DataType = objUsedExpr.ExprType
                    .LookupMethod = objUsedExpr.LookupType

                    'NB Be carefull if the following line of code is abstracted 
                    ' the reason is so that it gets called after the line above, 
                    ' specifically the line that asigns the UN-Friendly datatype name

                    .LookupMethodInvokeData = RetrieveLookup(.ID, False, True)

                    objUsedEntity = New CRptEntity(ConnectionString)
                    Dim oEntityCast As New ICast
                    oEntityCast.CastXBrowsable(objUsedEntity).Refresh()
                    oEntityCast.CastXBrowsable(objUsedEntity).SSeek(.ID)

                    .DefaultValue = objUsedEntity.Comparator

                    'Release the resource
                    objUsedEntity = Nothing
                    ' Add to the collection
                    If colParams Is Nothing Then
                        ReDim colParams(0)
                    Else
                        ReDim Preserve colParams(UBound(colParams) + 1)
                    End If
                    colParams(UBound(colParams)) = obj

                End With
            Next i
        End If
        Return colParams

    End Function


    Public Function GetSQLNormal(Optional ByVal LimitRows As Long = -1, _
        Optional ByVal DateFormat As String = "", _
        Optional ByVal DateDelimiter As String = "", _
        Optional ByVal ThisClauseOnly As String = "SQL", _
        Optional ByVal SubstituteParams As Boolean = False, _
        Optional ByVal ParamVals As Object = Nothing, _
        Optional ByVal MatchParamIdentifiers As Boolean = True, _
        Optional ByVal SubSysVars As Boolean = True) As String
        Dim ovwTmp As DataView
        Dim i As Integer
        Dim strWhere As String
        Dim strWhereAgg As String
        Dim strAggParamWhere As String
        Dim strHaving As String
        Dim sConStr As String
        Dim strOrderBy As String
        Dim xlTmp As Boolean       'used to insert analytic functions and change between between and normal where clauses
        Dim ls As IBrowsable
        Dim loCols As IBrowsable
        Dim oCont As IBrowsable
        Dim strSourceCols As String
        Dim strFilt As String
        Dim strTmpFilt As String
        Dim strParamSource As String
        Dim sWrapper As String
        Dim sName As String
        Dim sDupName As String
        Dim iSuffix As Long
        Dim sAlias As Object
        Dim llOverallLeftBracket As Long
        Dim llOverallRightBracket As Long
        Dim llNextLeftBracket As Long
        Dim llNextRightBracket As Long
        Dim llOverallLeftBracketAgg As Long
        Dim llOverallRightBracketAgg As Long
        Dim fltPLBreak As Boolean
        Dim fltAggPLBreak As Boolean
        Dim fltSLBreak As Boolean
        Dim fltIsColToCol As Boolean
        Dim lngAggFieldCount As Long
        Dim lngAggFilterCount As Long
        Dim strParamWhere As String      'used as an accumulator for just the param clauses
        Dim lngOpId As COperator.eOperators
        Dim loResLookups As CLookupData        'Lookup object for the aggregate functions

        Dim sColsToGroupBy As String
        Dim strAggregateDelimiter As String
        Dim strGrpAggBeginDelimiter As String
        Dim strGrpAggEndDelimiter As String
        Dim strGroupCol As String

        ' Param value sub
        Dim arrParamOps As Object
        Dim arrParamOpsCnt As Long

        Dim lsSysVarList As Object  'Stores system variable list for the data source level

        Dim SuppLiter As Boolean

        SuppLiter = SupportsLiterals     'Determine if the datasource will support literals

        'retrieve the expressions into a dataview
        ovwTmp = GetReportExpressionData(ID, Nothing, True)

        'Get the or/and operator object to encode ops for the where clause
        Dim objOp As New COperator
        objOp.CastBrowsable.Refresh()

        If SubSysVars Then
            'Call query to build system variable list
            lsSysVarList = modMetaData.GetContainerSysVarList(MyContainer.ID)

        End If

        loResLookups = GetLookupDataObject(eSupportedLookupObjects.eAggregates)


        If ovwTmp.Count > 0 Then
            lngAggFieldCount = 0
            llOverallLeftBracket = 0
            llOverallRightBracket = 0
            llNextLeftBracket = 0
            llNextRightBracket = 0

            fltPLBreak = True
            fltAggPLBreak = True
            fltSLBreak = True

            lngAggFilterCount = 0

            'loop through the expressions and pick out the display fields,
            'the filters, the parameters and the sort fields
            For i = 0 To ovwTmp.Count - 1

                If ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eDisplay Then

                    'Add aggregate functions
                    If MapNull(ovwTmp.Item(i).Item("Aggregator"), 0) > 0 Then
                        'Search the lookup object
                        If loResLookups.SSeek(ovwTmp.Item(i).Item("Aggregator")) Then
                            lngAggFieldCount = lngAggFieldCount + 1
                            'substitute delimiters
                            strAggregateDelimiter = loResLookups.Code & "("
                            strGrpAggEndDelimiter = ")"
                        End If
                    Else
                        strAggregateDelimiter = ""
                        strGrpAggEndDelimiter = ""
                    End If

                    'Is the field an expression or a raw datafield
                    If SuppLiter Then
                        strGroupCol = IIf(ovwTmp.Item(i).Item("is_raw_field") = CExpr.eExpressionTypes.eExcelExpr, "'=", "") & ovwTmp.Item(i).Item("expression_source") & IIf(ovwTmp.Item(i).Item("is_raw_field") = CExpr.eExpressionTypes.eExcelExpr, "'", "")
                    Else
                        strGroupCol = IIf(ovwTmp.Item(i).Item("is_raw_field") = CExpr.eExpressionTypes.eExcelExpr, 0, ovwTmp.Item(i).Item("expression_source"))
                    End If

                    sColsToGroupBy = sColsToGroupBy & strAggregateDelimiter & strGroupCol & strGrpAggEndDelimiter

                    If strAggregateDelimiter = "" And ovwTmp.Item(i).Item("is_raw_field") <> CExpr.eExpressionTypes.eExcelExpr Then
                        strGrpAggBeginDelimiter = strGrpAggBeginDelimiter & strGroupCol & ", " & vbNewLine
                    End If
                    sName = MapNull(ovwTmp.Item(i).Item("expression_source"), "")
                    iSuffix = 1
                    sDupName = sName
                    'Look for previous occurences of the field name
                    While IsIn(sAlias, sDupName)
                        iSuffix = iSuffix + 1
                        sDupName = "DupFieldName_" & iSuffix
                    End While
                    sName = sDupName

                    'Now see if an as is required
                    If iSuffix > 1 Then
                        sColsToGroupBy = sColsToGroupBy & " AS """ & sName & """ "
                    End If

                    sColsToGroupBy = sColsToGroupBy & ", " & vbNewLine

                    'Include alias in the list of used names
                    If IsArray(sAlias) Then
                        ReDim Preserve sAlias(UBound(sAlias) + 1)
                    Else
                        ReDim sAlias(1)
                    End If
                    sAlias(UBound(sAlias)) = sName

                End If

                If (ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eFilter) _
                    Or (ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggFilter) Then

                    'Cycle through the filters, ands & nots, and ors
                    lngOpId = ovwTmp.Item(i).Item("operator_id")

                    If Not IsIn(New Integer() {22, 21}, lngOpId) Then

                        sWrapper = GetDataTypeAttribute(ovwTmp.Item(i).Item("adtype"), "WRAPPER", DateDelimiter)

                        If ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggFilter Then
                            lngAggFilterCount += 1
                            sWrapper = OverRideWrapperForAggs(sWrapper, ovwTmp.Item(i).Item("Aggregator"))
                        End If

                        'This filter has a specific operator
                        ls = objOp.CastBrowsable
                        ls.SSeek(lngOpId)
                        strFilt = ls.Name
                        strTmpFilt = ls.raw_data("tech_op")
                        xlTmp = MapNull(ovwTmp.Item(i).Item("boolean_or_filter"), False)

                        If strTmpFilt = "" Then
                            strTmpFilt = strFilt
                        End If

                        'Substitute parameter values
                        'Get the value from function
                        strParamSource = SubstituteSysVars(MapNull(ovwTmp.Item(i).Item("Comparator"), ""), False, False, False, lsSysVarList, Nothing)

                        'Check Column To Column Flags
                        If FeatureSupported(7) Then
                            'this feature is ON
                            If MapNull(ovwTmp.Item(i).Item("filt_type"), CRptEntity.eSpecialFiltType.eNormal) = CRptEntity.eSpecialFiltType.eColToCol Then
                                'intercept and bypass!
                                fltIsColToCol = True
                            Else
                                fltIsColToCol = False
                            End If
                        Else
                            'this feature is OFF
                            fltIsColToCol = False
                        End If

                        If fltIsColToCol Then

                            'Set empty string so the filter's aidtype won't be the replacing Wrapper
                            sWrapper = ""

                            'Check that param is numeric value (= id to point the field id)
                            If IsNumeric(strParamSource) Then
                                'Translate the field id into the corrispective expression
                                strParamSource = GetExpressionSource(CLng(strParamSource))
                            Else
                                'Param is a string: Don't touch it!
                                strParamSource = strParamSource
                            End If

                        Else
                            'Not a Col2Col filt: Proceed
                            Select Case lngOpId
                                Case COperator.eOperators.eIn, COperator.eOperators.eNotIn
                                    'Do nothing, string already formatted for in
                                Case Else
                                    strParamSource = IsCorrectType(strParamSource, ovwTmp.Item(i).Item("adtype"), True, DateFormat, DateDelimiter)
                            End Select
                        End If

                        'For XLenSysVar
                        If InStr(strParamSource, "'") > 0 Then
                            strParamSource = ReplaceSingleQuotes(strParamSource)
                        End If

                        If strTmpFilt Like ("*<<*PARAM*>>*") Then
                            strTmpFilt = Replace(strTmpFilt, "<<", sWrapper)
                            strTmpFilt = Replace(strTmpFilt, ">>", sWrapper)
                            strTmpFilt = Replace(strTmpFilt, "PARAM", strParamSource)
                            strParamSource = ""
                        Else
                            Select Case lngOpId
                                Case COperator.eOperators.eIn, COperator.eOperators.eNotIn
                                    strParamSource = WrapParam(strParamSource, ovwTmp.Item(i).Item("adtype"))
                                    strParamSource = "(" & strParamSource & ")"
                                Case COperator.eOperators.eInSubQuery, COperator.eOperators.eNotInSubQuery
                                    'we are running a subquery, so run GetReportSQL to get the stuff
                                    If IsNumeric(strParamSource) Then
                                        strParamSource = "(" & vbNewLine & GetReportSQL(CLng(strParamSource), -1, DateFormat, DateDelimiter, _
                                            "SQL", True, ParamVals, False) & ")"
                                    Else
                                        strParamSource = "(" & vbNewLine & strParamSource & ")"
                                    End If

                                Case COperator.eOperators.eInParallelQuery, COperator.eOperators.eNotInParallelQuery
                                    'Parallel queries are not supported
                                    System.Diagnostics.Debugger.Break()

                                Case Else
                                    strParamSource = sWrapper & strParamSource & sWrapper
                            End Select
                        End If

                        If Not objOp.CastBrowsable.raw_data("needs_comparator") Then
                            strParamSource = ""
                        End If

                        strFilt = IIf(xlTmp, "OR ", "AND ") & _
                            IIf(IIf(ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggFilter, fltAggPLBreak, fltPLBreak), "[PRE_PARENTHESIS_HERE]", "")

                        'When the first filter string has been populated, set break flag to false
                        'Normal and aggregated filters each have their own first filter
                        If Not ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggFilter Then
                            fltPLBreak = False      'Reset pre-logic-break
                        Else
                            fltAggPLBreak = False
                        End If

                        'PRE + SUF logic break
                        If MapNull(ovwTmp.Item(i).Item("pre_logic_breaker"), False) Then
                            strFilt = strFilt & " ("
                            'Check if the filter is an aggregated filter
                            If ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eFilter Then
                                llOverallLeftBracket = llOverallLeftBracket + 1
                            ElseIf ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggFilter Then
                                llOverallLeftBracketAgg = llOverallLeftBracketAgg + 1
                            End If
                        End If

                        'Add compatibility for exposed expressions
                        strFilt = strFilt & GetSQLExpression(ovwTmp.Item(i).Row) & " " & strTmpFilt & " " & strParamSource

                        If MapNull(ovwTmp.Item(i).Item("suf_logic_breaker"), False) Then
                            strFilt = strFilt & " ) "
                            'Check if the filter is an aggregated filter
                            If ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eFilter Then
                                llOverallRightBracket = llOverallRightBracket + 1
                            ElseIf ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggFilter Then
                                llOverallRightBracketAgg = llOverallRightBracketAgg + 1
                            End If
                        End If

                        If MapNull(ovwTmp.Item(i).Item("Aggregator"), 0) > 0 Then
                            'The filter is an Aggregated Filter
                            strWhereAgg = strWhereAgg & strFilt & vbNewLine
                        Else
                            strWhere = strWhere & strFilt & vbNewLine
                        End If
                    End If
                End If

                If (ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eParameter) _
                    Or (ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggParameter) Then

                    sWrapper = GetDataTypeAttribute(ovwTmp.Item(i).Item("adtype"), "WRAPPER", DateDelimiter)
                    lngOpId = ovwTmp.Item(i).Item("operator_id")
                    ls = objOp.CastBrowsable
                    ls.SSeek(lngOpId)
                    strFilt = ls.Name
                    strTmpFilt = ls.raw_data("tech_op")
                    xlTmp = MapNull(ovwTmp.Item(i).Item("boolean_or_filter"), False)

                    If strTmpFilt = "" Then
                        strTmpFilt = strFilt
                    End If

                    'Parameter placeholder to be substituted later
                    strParamSource = "<PARAM:" & ovwTmp.Item(i).Item("ID") & ">" & "</PARAM:" & ovwTmp.Item(i).Item("ID") & ">"

                    If strTmpFilt Like ("*<<*PARAM*>>*") Then
                        strTmpFilt = Replace(strTmpFilt, "<<", sWrapper)
                        strTmpFilt = Replace(strTmpFilt, ">>", sWrapper)
                        strTmpFilt = Replace(strTmpFilt, "PARAM", strParamSource)
                        strParamSource = ""
                    Else
                        Select Case lngOpId
                            Case COperator.eOperators.eIn, COperator.eOperators.eNotIn
                                strParamSource = "(" & strParamSource & ")"
                            Case Else
                                strParamSource = sWrapper & strParamSource & sWrapper
                        End Select
                    End If

                    If objOp.CastBrowsable.raw_data("needs_comparator") Then

                        'for Embedded Params
                        If IsArray(ParamVals) Then

                            If Not IsArray(arrParamOps) Then
                                'Not yet set: Create empty list
                                ReDim arrParamOps(UBound(ParamVals, 2))
                                arrParamOpsCnt = LBound(ParamVals, 2)
                            End If
                            If arrParamOpsCnt <= UBound(arrParamOps, 1) Then arrParamOps(arrParamOpsCnt) = lngOpId
                            arrParamOpsCnt = arrParamOpsCnt + 1
                        End If
                    Else
                        strParamSource = ""
                    End If

                    If MapNull(ovwTmp.Item(i).Item("is_raw_field"), 0) <> CExpr.eExpressionTypes.ePassThroughParam Then

                        strParamWhere = strParamWhere & IIf(xlTmp, "OR ", "AND ") & _
                            IIf(fltSLBreak, "[PRE_PARENTHESIS_HERE]", "")

                        'When the second filter string has been populated, set break flag to false
                        fltSLBreak = False

                        'BEGIN PRE + SUF logic break.
                        If MapNull(ovwTmp.Item(i).Item("pre_logic_breaker"), False) Then
                            strParamWhere = strParamWhere & " ("
                            llNextLeftBracket = llNextLeftBracket + 1
                        End If

                        'Add compatibility for exposed expressions
                        strParamWhere = strParamWhere & GetSQLExpression(ovwTmp.Item(i).Row) & " " & strTmpFilt & " " & strParamSource

                        If MapNull(ovwTmp.Item(i).Item("suf_logic_breaker"), False) Then
                            strParamWhere = strParamWhere & " ) "
                            llNextRightBracket = llNextRightBracket + 1
                        End If

                        strParamWhere = strParamWhere & vbNewLine

                    ElseIf IsArray(ParamVals) Then
                        SubstituteSysVars(GetSQLExpression(ovwTmp.Item(i).Row), False, False, False, lsSysVarList, ParamVals(2, arrParamOpsCnt - 1))
                    End If
                End If

                If ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eSort Then
                    'Add compatibility for exposed expressions
                    strOrderBy = strOrderBy & GetSQLExpression(ovwTmp.Item(i).Row)
                    strOrderBy = strOrderBy & IIf(MapNull(ovwTmp.Item(i).Item("descending"), False) = False, " ", " DESC")
                    strOrderBy = strOrderBy & ", "
                End If
            Next

        End If

        If (llOverallRightBracket - llOverallLeftBracket) > 0 Then
            strWhere = Replace(strWhere, "[PRE_PARENTHESIS_HERE]", New String("("c, CInt(llOverallRightBracket - llOverallLeftBracket)))
        Else
            strWhere = Replace(strWhere, "[PRE_PARENTHESIS_HERE]", "")
        End If

        If (llOverallLeftBracket - llOverallRightBracket) > 0 Then
            'Update: add the suffix brackets
            strWhere = strWhere & New String(")"c, CInt(llOverallLeftBracket - llOverallRightBracket))
        End If

        'AGG FILTER BRACKETS
        'Aggregated filters must be splitted
        If (llOverallRightBracketAgg - llOverallLeftBracketAgg) > 0 Then
            strWhereAgg = Replace(strWhereAgg, "[PRE_PARENTHESIS_HERE]", New String("("c, CInt(llOverallRightBracketAgg - llOverallLeftBracketAgg)))
        Else
            strWhereAgg = Replace(strWhereAgg, "[PRE_PARENTHESIS_HERE]", "")
        End If


        If (llOverallLeftBracketAgg - llOverallRightBracketAgg) > 0 Then
            'Update: add the suffix brackets
            strWhereAgg = strWhereAgg & New String(")"c, CInt(llOverallLeftBracketAgg - llOverallRightBracketAgg))
        End If

        If (llNextRightBracket - llNextLeftBracket) > 0 Then
            strParamWhere = Replace(strParamWhere, "[PRE_PARENTHESIS_HERE]", New String("("c, CInt(llNextRightBracket - llNextLeftBracket)))
        Else
            strParamWhere = Replace(strParamWhere, "[PRE_PARENTHESIS_HERE]", "")
        End If

        If (llNextLeftBracket - llNextRightBracket) > 0 Then
            'Update: add the suffix brackets
            strParamWhere = strParamWhere & New String(")"c, CInt(llNextLeftBracket - llNextRightBracket))
        End If

        'Param Where must be output as well
        sConStr = strWhere & strParamWhere
        strHaving = strWhereAgg & strAggParamWhere

        If Right(sColsToGroupBy, 4) = ", " & vbNewLine Then sColsToGroupBy = Left(sColsToGroupBy, Len(sColsToGroupBy) - 4)
        If Right(strGrpAggBeginDelimiter, 4) = ", " & vbNewLine Then strGrpAggBeginDelimiter = Left(strGrpAggBeginDelimiter, Len(strGrpAggBeginDelimiter) - 4)

        'Remove GROUP BY clause from sql statement if there is no aggregate function involved in the statement
        If lngAggFieldCount + lngAggFilterCount <= 0 Then
            strGrpAggBeginDelimiter = ""
        End If

        If Left(sConStr, 4) = "AND " Then sConStr = Mid(sConStr, 5)
        If Left(sConStr, 3) = "OR " Then sConStr = Mid(sConStr, 4)
        'End SQL statement Order by clause with a comma
        If Right(strOrderBy, 2) = ", " Then strOrderBy = Left(strOrderBy, Len(strOrderBy) - 2)
        If Left(strParamWhere, 4) = "AND " Then strParamWhere = Mid(strParamWhere, 5)
        If Left(strParamWhere, 3) = "OR " Then strParamWhere = Mid(strParamWhere, 4)
        If Left(strWhere, 4) = "AND " Then strWhere = Mid(strWhere, 5)
        If Left(strWhere, 3) = "OR " Then strWhere = Mid(strWhere, 4)
        If Left(strHaving, 4) = "AND " Then strHaving = Mid(strHaving, 5)
        'Remove potential leading "or" introduced by the filter trimm
        If Left(strHaving, 3) = "OR " Then strHaving = Mid(strHaving, 4)
        If Left(strAggParamWhere, 4) = "AND " Then strAggParamWhere = Mid(strAggParamWhere, 5)
        If Left(strAggParamWhere, 3) = "OR " Then strAggParamWhere = Mid(strAggParamWhere, 4)
        If Left(strWhereAgg, 4) = "AND " Then strWhereAgg = Mid(strWhereAgg, 5)
        If Left(strWhereAgg, 3) = "OR " Then strWhereAgg = Mid(strWhereAgg, 4)

        'Enclose param Where and Having clauses with parenthesis
        If Trim(sConStr) > "" Then sConStr = "(" & sConStr & ")"
        If Trim(strHaving) > "" Then strHaving = "(" & strHaving & ")"

        'Define the SQL and the strFrom parts
        Children.Refresh()
        Children.SSeek(1)    'Point to the FROM set of columns
        loCols = Children.Children
        loCols.CastMe().ReportID = ID
        loCols.Refresh()
        If Not loCols.NoData Then
            ls = loCols
            ls.MoveFirst()
            While Not ls.EOF
                oCont = MyContainer

                If oCont.raw_data("is_join") = CContainer.eContainerTypes.eJoin Then
                    strSourceCols = strSourceCols & oCont.CastMe().SourceExpr & ", "
                ElseIf oCont.raw_data("is_join") = CContainer.eContainerTypes.eERModel Then
                    'Get Connection and ConnectionType objects so we can get er_table_naming field
                    oCont.Parent = MyConnection
                    oCont.Parent.Parent = MyConnectionType
                    strSourceCols = strSourceCols & oCont.CastMe().SourceExpr & ", "
                Else
                    strSourceCols = strSourceCols & oCont.CastMe().SourceExpr & ", "
                End If

                ls.MoveNext()
            End While
            ls = Nothing
        End If

        If Right(strSourceCols, 2) = ", " Then strSourceCols = Left(strSourceCols, Len(strSourceCols) - 2)

        If SubstituteParams Then
            If IsArray(ParamVals) Then
                sConStr = Me.SubstituteParameters(sConStr, ParamVals, MatchParamIdentifiers, arrParamOps)
            End If
        End If

        'Concatenate SQLs
        Dim strSQL As String     'Local string to be used in GetSQL function

        strSQL = _
            "SELECT " & _
            IIf(raw_data("distinct_rows") = True, " DISTINCT ", "") & _
            IIf(LimitRows = -1, "", "TOP " & LimitRows) & vbNewLine & _
            sColsToGroupBy & vbNewLine & _
            "FROM " & strSourceCols & vbNewLine

        If Len(sConStr) > 0 Then
            strSQL = strSQL & vbNewLine & _
                IIf(DoesContainWhereClause(strSourceCols), "AND ", "WHERE ") & _
                sConStr & vbNewLine
        End If

        If Len(strGrpAggBeginDelimiter) > 0 Then
            strSQL = strSQL & "GROUP BY " & vbNewLine & strGrpAggBeginDelimiter & vbNewLine
        End If

        If Len(strHaving) > 0 Then
            strSQL = strSQL & "HAVING " & vbNewLine & strHaving & vbNewLine
        End If

        If Len(strOrderBy) > 0 Then
            strSQL = strSQL & "ORDER BY " & vbNewLine & strOrderBy & vbNewLine
        End If

        'Nullify the filters object
        objOp = Nothing

        If SubSysVars Then
            strSQL = SubstituteSysVars(strSQL, False, False, False, lsSysVarList, Nothing)
            sColsToGroupBy = SubstituteSysVars(sColsToGroupBy, False, False, False, lsSysVarList, Nothing)
            strSourceCols = SubstituteSysVars(strSourceCols, False, False, False, lsSysVarList, Nothing)
            sConStr = SubstituteSysVars(sConStr, False, False, False, lsSysVarList, Nothing)
            strOrderBy = SubstituteSysVars(strOrderBy, False, False, False, lsSysVarList, Nothing)
            strGrpAggBeginDelimiter = SubstituteSysVars(strGrpAggBeginDelimiter, False, False, False, lsSysVarList, Nothing)
            strWhere = SubstituteSysVars(strWhere, False, False, False, lsSysVarList, Nothing)
            strParamWhere = SubstituteSysVars(strParamWhere, False, False, False, lsSysVarList, Nothing)
            ' HAVING
            strHaving = SubstituteSysVars(strHaving, False, False, False, lsSysVarList, Nothing)
        End If

        'assign to function
        Select Case ThisClauseOnly
            Case "SQL"
                GetSQLNormal = strSQL
            Case "SELECT"
                GetSQLNormal = sColsToGroupBy
            Case "FROM"
                GetSQLNormal = strSourceCols
            Case "WHERE"
                GetSQLNormal = sConStr
            Case "ORDER"
                GetSQLNormal = strOrderBy
            Case "GROUP"
                GetSQLNormal = strGrpAggBeginDelimiter
            Case "FILT"
                GetSQLNormal = strWhere
            Case "PARAM"
                GetSQLNormal = strParamWhere
            Case "HAVING"
                GetSQLNormal = strHaving
        End Select

    End Function

    Private Function SQLFromFile() As String
        'Returns the SQL from C:\RPT<rpt_id>SQL.TXT
        'For testing purposes only

        Dim fsFileStream As System.IO.FileStream
        Dim sFile As String
        Dim fStr As String
        Dim bBytes() As Byte
        Dim iCount As Integer

        sFile = "c:\rpt" & ID & "sql.txt"                 'For now this is the sql query

        fsFileStream = New System.IO.FileStream(sFile, System.IO.FileMode.Open)

        ReDim bBytes(0 To CInt(fsFileStream.Length - 1))
        fsFileStream.Read(bBytes, 0, CInt(fsFileStream.Length()))

        For iCount = 0 To bBytes.Length() - 1
            fStr = fStr & Chr(bBytes(iCount))
        Next
        Return fStr
    End Function

    Public Function GetSQLStoredProc(Optional ByVal LimitRows As Long = -1, _
        Optional ByVal DateFormat As String = "", _
        Optional ByVal DateDelimiter As String = "", _
        Optional ByVal ThisClauseOnly As String = "SQL", _
        Optional ByVal SubstituteParams As Boolean = False, _
        Optional ByVal ParamVals As Object = Nothing, _
        Optional ByVal MatchParamIdentifiers As Boolean = True, _
        Optional ByVal SubSysVars As Boolean = True) As String
        'Generates the code for the stored procedure.
        'DOES NOT SUBSTITUTE PARAMS!! THINK WE CAN CHANGE PARAMS FROM [PARAM1] to @param1, but stored proc support needs to be
        'finished before big changes to the param support

        Dim oCont As IBrowsable     'Link to the SP CContainer object
        Dim i As Integer
        Dim sSPName As String       'the raw SQL

        Dim ovwTmp As DataView
        Dim sUserEnteredValues As Object

        oCont = MyContainer

        ovwTmp = GetReportExpressionData(ID, Nothing, True)

        'StripSysVars from sp
        If SubSysVars Then
            'Call query to build system variable list
            sUserEnteredValues = GetContainerSysVarList(MyContainer.ID)
        End If

        If IsArray(ParamVals) Then
            Dim intCurrentParamsPosition As Long
            intCurrentParamsPosition = LBound(ParamVals, 2)
            For i = 0 To ovwTmp.Count - 1
                If ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eParameter Or _
                        ovwTmp.Item(i).Item("report_entity_type_id") = eRptEntityGroups.eAggParameter Then
                    intCurrentParamsPosition = intCurrentParamsPosition + 1
                    If MapNull(ovwTmp.Item(i).Item("is_raw_field"), 0) = CExpr.eExpressionTypes.ePassThroughParam Then
                        SubstituteSysVars(GetSQLExpression(ovwTmp.Item(i).Row), False, False, False, sUserEnteredValues, ParamVals(2, intCurrentParamsPosition - 1))
                    End If
                End If
            Next
        End If

        sSPName = sSPName & oCont.CastMe.SourceExpr

        If SubSysVars Then
            GetSQLStoredProc = SubstituteSysVars(sSPName, False, False, False, sUserEnteredValues, Nothing)
        Else
            GetSQLStoredProc = sSPName
        End If
    End Function


    Private ReadOnly Property raw_data() As System.Data.DataRowView Implements IBrowsable.raw_data
        Get
            raw_data = dvData.Item(miCurrRow)
        End Get
    End Property

    Public ReadOnly Property SupportsLiterals() As Boolean
        Get
            ' BUG 515 - If this is a union report it will return stored procedures by default, so you cannot allow literals
            ' For union reports
            If Me.IsUnionReport Then
                Return False
            End If

            SupportsLiterals = Me.MyConnectionType.raw_data("literals_support")
        End Get
    End Property

    Public WriteOnly Property OverRideHiddenReportsFlag() As Integer
        Set(ByVal Value As Integer)

            mblnOverRideHiddenFlag = Value
        End Set
    End Property

    Private Function GetSQLExpression(ByRef drFields As DataRow) As Object
        'DESC: To wrap up the code for handling fields which are aggregated
        ' when creating the sql, as opposed to the table.fieldname only cose previosuly used.

        Dim lLookups As CLookupData
        Dim sAggregateDelimiter As String
        Dim sAggEndDelimiter As String

        lLookups = GetLookupDataObject(eSupportedLookupObjects.eAggregates)

        'Return the source string
        If MapNull(drFields.Item("Aggregator"), 0) > 0 Then
            'Search the lookup object
            If lLookups.SSeek(drFields.Item("Aggregator")) Then
                'substitute delimiters
                sAggregateDelimiter = lLookups.Code & "("
                sAggEndDelimiter = ")"
            End If
        Else
            sAggregateDelimiter = ""
            sAggEndDelimiter = ""
        End If

        'Return the string
        GetSQLExpression = sAggregateDelimiter & drFields("expression_source") & sAggEndDelimiter
    End Function


    Public Function GetLookupDataObject(ByVal LookupObjectType As eSupportedLookupObjects) As CLookupData

        'DESC: Encapsulates the functionality of the function which creates an updates a CLookups

        ' The stored values of the aggregation functions
        Dim urlLookValues() As Object
        ' The display values of the aggregation functions
        Dim lookIDs() As Object
        ReDim urlLookValues(5)
        ReDim lookIDs(5)

        urlLookValues(0) = CRptEntity.eAggregators.eNone
        lookIDs(0) = "[None]"

        urlLookValues(1) = CRptEntity.eAggregators.eAvg
        lookIDs(1) = "Average"

        urlLookValues(2) = CRptEntity.eAggregators.eCount
        lookIDs(2) = "Count"

        urlLookValues(3) = CRptEntity.eAggregators.eMax
        lookIDs(3) = "Maximum"

        urlLookValues(4) = CRptEntity.eAggregators.eMin
        lookIDs(4) = "Minimum"

        urlLookValues(5) = CRptEntity.eAggregators.eSum
        lookIDs(5) = "Sum"

        'DESC: Aggregation Functions
        Dim CodeLookValues() As Object
        ReDim CodeLookValues(5)

        CodeLookValues(0) = "[None]"

        CodeLookValues(1) = "AVG"

        CodeLookValues(2) = "COUNT"

        CodeLookValues(3) = "MAX"

        CodeLookValues(4) = "MIN"

        CodeLookValues(5) = "SUM"

        GetLookupDataObject = New CLookupData

        Select Case LookupObjectType
            Case eSupportedLookupObjects.eAggregates
                'Simply pass the object on
                GetLookupDataObject.Construct(urlLookValues, lookIDs, CodeLookValues)

            Case Else
                Err.Raise(1, "CXLentFactory.GetLookupDataObject", "Unsupported lookup object requested.")
        End Select

    End Function

    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            IBrowsable_NoData = IIf(dvData.Count = 0, True, False)
        End Get
    End Property

    Private Function SubstituteParameters(ByVal WhereClause As String, ByVal ParamVals As Object, ByVal MatchParamIdentifiers As Boolean, ByVal ArrParamOps As Object) As String
        'DESC: To insert defined values into the required positions in the raw SQL
        'substitutes the param values held in the param array into the position
        '       defined by <PARAM:[ENTITY ID]></PARAM:[ENTITY ID]>
        ' NOTE: The array element where identifiers live is now encoded with the comparator
        'as <PARAM:[ENTITY ID]>[Comparator]</PARAM:[ENTITY ID]>

        Const lTextOffset As Long = 9
        Dim p1 As Long
        Dim p2 As Long
        Dim p3 As Long
        Dim prefix As String
        Dim Source As String
        Dim suffix As String
        Dim arrUnaryOps(1) As Integer

        Dim skipThatValue As Boolean

        'Allow me to decide if the unary op will get wrapper or not
        arrUnaryOps(0) = 17
        arrUnaryOps(1) = 18

        If IsArray(ParamVals) Then
            If MatchParamIdentifiers Then
                'Loop through the params matching the elements into the Where Clause where the ids match the same ids
                For p1 = LBound(ParamVals, 2) To UBound(ParamVals, 2)
                    skipThatValue = IsIn(arrUnaryOps, ArrParamOps(p1))
                    If Not skipThatValue Then
                        'For XLenSysVar
                        If InStr(ParamVals(2, p1), "'") > 0 Then
                            ParamVals(2, p1) = ReplaceSingleQuotes(ParamVals(2, p1))
                        End If
                    End If

                    WhereClause = Replace(WhereClause, ParamVals(1, p1), ParamVals(2, p1), 1, -1, vbBinaryCompare)
                Next

            Else
                'Loop through the whereclause looking for <PARAM: entries.
                'Just insert values from the Param array.  These should be in the same order

                For p1 = LBound(ParamVals, 2) To UBound(ParamVals, 2)
                    p2 = InStr(WhereClause, "<PARAM:", vbBinaryCompare)
                    If p2 > 0 Then
                        prefix = Left(WhereClause, (p2 - 1))
                        p3 = InStr(WhereClause, "></PARAM:", vbBinaryCompare)
                        suffix = Mid(WhereClause, (p3 + lTextOffset))
                        p3 = InStr(suffix, ">", vbBinaryCompare)
                        suffix = Mid(suffix, (p3 + 1))

                        skipThatValue = IsIn(arrUnaryOps, ArrParamOps(p1))
                        If Not skipThatValue Then
                            'For XLenSysVar
                            If InStr(ParamVals(2, p1), "'") > 0 Then
                                ParamVals(2, p1) = Replace(ParamVals(2, p1), "'", "''", 1, -1, vbBinaryCompare)
                            End If
                        End If

                        Source = ParamVals(2, p1)
                        WhereClause = prefix & Source & suffix
                    End If
                Next
            End If
        End If
        SubstituteParameters = WhereClause
    End Function
    Public Function IsUnionReport() As Boolean
        If FeatureSupported(4) Then
            Dim intReportCode As CGroup.enumReportTypes = MapNull(raw_data("consolidator"), CGroup.enumReportTypes.eNormalReport)
            IsUnionReport = intReportCode = CGroup.enumReportTypes.eUnionReport Or intReportCode = CGroup.enumReportTypes.eETLUnion
        Else
            IsUnionReport = False
        End If
    End Function
    Public Function RetrieveLookup(ByVal iEntityID As Integer, ByRef blnMultiLookup As Boolean, Optional ByVal returnLookupInvokeDataOnly As Boolean = False) As Object
        Dim enmLookupType As Integer        'the Enumerate lookup method used
        Dim strLookupSpec As Object         'the query inside or file name with which to pass to the lookup factory
        Dim oExpr As CExpr
        Dim strSQL As String

        oExpr = New CExpr(Me.ConnectionString)

        Dim blnDistinctLookup As Boolean       'For all the cases where the data source is 3, distinct is 0, therefore true
        blnDistinctLookup = Me.SupportsDistinct

        'Used to display a summary of the Where clause
        Dim lTmp As Object
        lTmp = Me.Children
        lTmp.CastBrowsable.Refresh()
        lTmp.CastBrowsable.SSeek(4)
        lTmp = lTmp.CastBrowsable.Children
        lTmp.ReportID = Me.ID
        lTmp.CastBrowsable.Refresh()
        lTmp.CastBrowsable.SSeek(iEntityID)
        If lTmp.CastBrowsable.raw_data("operator_id") = 17 Or lTmp.CastBrowsable.raw_data("operator_id") = 18 Then
            blnMultiLookup = True
        Else
            blnMultiLookup = False
        End If

        oExpr.ThisID = lTmp.CastBrowsable.raw_data("entity_id")
        Dim oICast As New ICast
        oICast.CastXBrowsable(oExpr).Refresh()

        ' Extract the lookup spec and type as it will take a whole extra DB call
        ' to pick this up in the GetLookupObject function

        '==================
        'Lookup from the table entity if it is a dervived fields
        '==================
        enmLookupType = oExpr.LookupType
        strLookupSpec = oExpr.Lookup

        Dim sSource As Object
        sSource = oICast.CastXBrowsable(oExpr).raw_data("source")

        'Get the look up type from the report entity expression
        Select Case enmLookupType
            Case LookupTypesEnum.eDirectContainer
                'Return SQL string based on container table and fields
                strSQL = GetLookupSQL(sSource, blnDistinctLookup)
                'Get different response based on execution mode. In fact, if the
                'invoke method is called from an ASP code, this must retun the invocation code to
                'be assigned to a temporary variable by the ASP caller, since RunTimeInvoke 
                'is not visible to the ASP code.
                If returnLookupInvokeDataOnly Then
                    Return strSQL
                Else
                    RetrieveLookup = ExecuteLookupSQL(strSQL)
                End If

            Case LookupTypesEnum.eSQLLookup, LookupTypesEnum.eSQLLookupPair, LookupTypesEnum.eSQLLookupMultiselect, LookupTypesEnum.eSQLLookupPairMultiselect
                strSQL = MapNull(strLookupSpec, "")

                'Get different response based on execution mode. In fact, if the
                'invoke method is called from an ASP code, this must retun the invocation code to
                'be assigned to a temporary variable by the ASP caller, since RunTimeInvoke 
                'is not visible to the ASP code.
                If returnLookupInvokeDataOnly Then
                    Return strSQL
                Else
                    RetrieveLookup = ExecuteLookupSQL(strSQL)
                End If

            Case LookupTypesEnum.eDerivedBaseTable
                Dim ARRtext As String
                'Execute the lookup query.
                ARRtext = oExpr.LookupSQLBaseTable(blnDistinctLookup)
                'Get different response based on execution mode. In fact, if the
                'invoke method is called from an ASP code, this must retun the invocation code to
                'be assigned to a temporary variable by the ASP caller, since RunTimeInvoke 
                'is not visible to the ASP code.
                If returnLookupInvokeDataOnly Then
                    Return ARRtext
                Else
                    RetrieveLookup = ExecuteLookupSQL(ARRtext)
                End If

            Case LookupTypesEnum.eTextFile
                'Get different response based on execution mode. In fact, if the
                'invoke method is called from an ASP code, this must retun the invocation code to
                'be assigned to a temporary variable by the ASP caller, since RunTimeInvoke 
                'is not visible to the ASP code.

                If returnLookupInvokeDataOnly Then
                    Return strLookupSpec
                Else
                    RetrieveLookup = modLookups.GetLookupFromFile(strLookupSpec)
                End If
        End Select

    End Function
    Public ReadOnly Property SupportsDistinct() As Boolean
        Get
            If Me.IsUnionReport Then
                Return True
            End If

            SupportsDistinct = Me.MyConnectionType.raw_data("distinct_support")
        End Get
    End Property

    Private Function ExecuteLookupSQL(ByVal strLookup As String) As Object
        'Execute the SQL with a connection timeout and
        'return the resulting DataView as an Array
        Dim execExecSQL As CExec
        execExecSQL = New CExec

        Dim lngConnTimeout As Integer = 10

        Dim ovwResultSet As DataView

        Dim strConString As String
        strConString = CType(MyConnection, CCon).ConnectionString

        ovwResultSet = execExecSQL.Exec(strConString, strLookup, False, lngConnTimeout, 500)
        If Not ovwResultSet Is Nothing Then
            ExecuteLookupSQL = DataViewToArray(ovwResultSet)
        Else
            ExecuteLookupSQL = Nothing
        End If

    End Function
    Public WriteOnly Property LoginID() As Long
        Set(ByVal Value As Long)
            Me.mlngLoginID = Value
        End Set
    End Property


    Public WriteOnly Property UseSecurity() As Boolean
        Set(ByVal Value As Boolean)
            mblnUseSecurity = Value
        End Set
    End Property

    Public ReadOnly Property Data() As System.Data.DataSet
        Get
            Data = Me.dsDataSet

        End Get
    End Property

    Public ReadOnly Property MyCSAASReport() As CSAASReport
        Get
            Dim pRep As New CSAASReport(Me.ConnectionString)

            pRep.GetByID(ID)
            Return pRep
        End Get
    End Property

    Public Enum eSecuredActions As Integer

        ReportAll = 10101
        ReportOpen = 10102
        ReportEdit = 10103
        ReportDelete = 10104
        ReportMove = 10105
        ReportCopy = 10106

        ReportUse = 10107
        ReportHistory = 10108
        ReportExport = 10109

        ReportEditTemplate = 10110
        'Folder Secured Actions
        FolderAll = 10201
        FolderOpen = 10202
        FolderAddChildren = 10203
        FolderEdit = 10204
        FolderDelete = 10205

        FolderUse = 10206
        'Container Secured Actions
        CntUseInReport = 10301
        CntSelectForReport = 10302

        'Connection Secured Actions
        'Note that Connections will not be secured on their own,
        'but by their type. Therefore no Connection support
        ConnUseInReport = 10401

        'Root Category against which to check run report action
        RootAll = 10501
        RootOpen = 10502
        RootAddChildren = 10503
        RootToggleOutputMode = 10504

        'These are entirely dependent on the license which has been introduced into the system
        AdminRootAll = 10601
        AdminRootOpen = 10602
        AdminRootAddChildren = 10603
        AdminRootEdit = 10604
        AdminRootLicenseMngr = 10605
        AdminRootMetaBaseUpd = 10606
        AdminRootCommunity = 10607

        'Allow setting of configuration parameters
        AdminRootConfigRender = 10608

        ' Client Interfaces Management Log
        AdminRootMngLogs = 10609

        AdminConnall = 10701
        AdminConnOpen = 10702
        AdminConnAddChildren = 10703
        AdminConnEdit = 10704
        AdminConnDelete = 10705
        AdminConnMove = 10706
        AdminConnCopy = 10707

        AdminConnUse = 10708
        AdminConnImportReport = 10709

        AdminCntAll = 10801
        AdminCntOpen = 10802
        AdminCntAddChildren = 10803
        AdminCntEdit = 10804
        AdminCntDelete = 10805
        AdminCntMove = 10806
        AdminCntCopy = 10807

        AdminCntUse = 10808

        'Connection types
        AdminConnTypeAll = 10901
        AdminConnTypeOpen = 10902
        AdminConnTypeAddChildren = 10903
        AdminConnTypeEdit = 10904
        AdminConnTypeDelete = 10905

        AdminConnTypeCreateMBFile = 10905

    End Enum

    Public Enum eMetaDataObjectType As Integer

        ConnectionType = 1
        Connection = 2
        Container = 3
        Expression = 4
        Folder = 5

        Report = 6
        ReportEntity = 7

        Root = 8
        AdminRoot = 9

        AdminConnection = 10
        AdminContainer = 11
        AdminConnType = 12

    End Enum

    Public Enum eSupportedLookupObjects
        eAggregates = 1
    End Enum

End Class
