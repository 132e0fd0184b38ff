Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace PLSERIAL
''' <summary>
''' Shared lookups and updates over the metadata tables. Every query is built as a string with
''' integer ids appended directly and text values quoted, and it goes through GData: GetDataValue
''' for a single value, GetDataRecordset or GetUpdateableRecordset for rows, GetDataArray for
''' arrays, and ExecTransaction for writes.
''' </summary>
Module modMetaData

    ''' <summary>
    ''' The explicit values 1 to 12 are used by GetMetaDataEntityName to choose a table. Root (8)
    ''' and AdminRoot (9) have no table there, and the Admin members share tables with their plain
    ''' counterparts.
    ''' </summary>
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

    ''' <summary>
    ''' Only the first member is numbered, so the rest count up from it: eDisplay = 2,
    ''' eCubeDefDimension = 13, eCubePageDimension = 16. These numbers go into SQL as
    ''' report_entity_type_id, so inserting or reordering members changes which stored rows every
    ''' query here matches.
    ''' </summary>
    Public Enum enumRptEntityGroups As Integer
        eSourceContainer = 1
        eDisplay
        eFilter
        eParameter
        eSort
        eOutputTo
        eAggFilter
        eAggParameter
        eUnionChildReport
        eCubeColDimension
        eCubeRowDimension
        eCubeMeasure
        eCubeDefDimension
        eCubeDefMeasure
        eCubeDefLevel
        eCubePageDimension
    End Enum

#Region "enumLicenseATT_UnlockKey"
    ''' <summary>
    ''' No value is given, so the members count up from eMaster = 0 to eTrial = 8.
    ''' </summary>
    Public Enum eLicenseLevel As Integer
        eMaster
        eHighEnd
        eLowEnd
        eDeveloper
        eExpressUnRegistered
        eExpressRegistered
        ePastelLowEnd
        ePastelHighEnd
        eTrial
    End Enum


#End Region

    ''' <summary>
    ''' The id is appended as a number, so no quoting is needed. The single value that GData returns
    ''' is assigned to the String result.
    ''' </summary>
    Public Function GetContainerSource(ByVal ID As Integer) As String
        Dim SQL As String

        SQL = "SELECT source FROM [container] WHERE id = " & ID & ";"
        GetContainerSource = GData.GetDataValue(SQL)
    End Function

    Public Function GetReportContainer(ByVal ID As Integer) As String
        Dim sSQL As String

        sSQL = "SELECT c.source" & vbCrLf & _
        "FROM report r " & vbCrLf & _
        "INNER JOIN report_entity re on r.id =re.report_id " & vbCrLf & _
        "INNER JOIN container c " & vbCrLf & _
        "ON re.entity_id = c.id " & vbCrLf & _
        "WHERE report_entity_type_id = " & enumRptEntityGroups.eSourceContainer & " " & vbCrLf & _
        "AND r.id = " & ID & " " & vbCrLf & _
        ";"

        ' Joins report to container through report_entity rows of type eSourceContainer (1). This
        ' gives the source of the container that a report reads from, for example the source of
        ' container 12 when report 5 has a type-1 entity with entity_id 12.
        sSQL = "SELECT c.source" & vbCrLf & _
        "FROM report r, report_entity re,  container c " & vbCrLf & _
        "WHERE r.id =re.report_id " & vbCrLf & _
        "AND re.entity_id = c.id " & vbCrLf & _
        "AND report_entity_type_id = " & enumRptEntityGroups.eSourceContainer & " " & vbCrLf & _
        "AND r.id = " & ID & " " & vbCrLf & _
        ";"

        ' The extra parentheses pass sSQL as an expression, so even a ByRef parameter could not
        ' change the local string.
        GetReportContainer = GData.GetDataValue((sSQL))

    End Function

    ''' <summary>
    ''' With a field-name array, the result is an array whose slot i holds the value of the field
    ''' named in slot i, and the recordset is closed. Without one, the open recordset itself is
    ''' returned, and the caller must close it.
    ''' </summary>
    Public Function GetContainerData(ByVal ContainerID As Integer, Optional ByVal arrFieldsAsArray As Object = Nothing) As Object
        'If arrFieldsAsArray is specified then will return an array of he stated field values
        'otherwise will return a recordset of the container data as a whole
        Dim SQL As String
        Dim rst As ADODB.Recordset
        Dim arrFieldValues As Object
        Dim LoopIdx As Integer
        Dim FieldName, FieldValue As String

        SQL = "SELECT * FROM [container] WHERE id = " & ContainerID & ";"
        rst = GData.GetDataRecordset(SQL)
        If IsNothing(arrFieldsAsArray) Then
            GetContainerData = rst
        Else
            ' ReDim sizes from 0 to the input's upper bound. For input {"name", "source"}, slot 0
            ' holds name and slot 1 holds source. If the input starts at 1, slot 0 stays empty.
            ReDim arrFieldValues(UBound(arrFieldsAsArray))
            For LoopIdx = LBound(arrFieldsAsArray) To UBound(arrFieldsAsArray)
                ' Values come from the current record with no EOF test, so ContainerID must match
                ' an existing row.
                arrFieldValues(LoopIdx) = rst.Fields(arrFieldsAsArray(LoopIdx)).Value
            Next
            rst.Close()
            GetContainerData = arrFieldValues
        End If
        rst = Nothing
    End Function

    ''' <summary>
    ''' Same pattern as GetContainerData, but over connection_info. It returns either an array of
    ''' the named field values from the matching row, or the open recordset for the caller to close.
    ''' </summary>
    Public Function GetConnectionInfoData(ByVal ConnectionID As Integer, Optional ByVal arrFieldsAsArray As Object = Nothing) As Object
        'If arrFieldsAsArray is specified then will return an array of he stated field values
        'otherwise will return a recordset of the connection data as a whole
        Dim SQL As String
        Dim rst As ADODB.Recordset
        Dim arrFieldValues As Object
        Dim LoopIdx As Integer
        Dim FieldName, FieldValue As String

        SQL = "SELECT * FROM connection_info WHERE id = " & ConnectionID & ";"
        rst = GData.GetDataRecordset(SQL)
        If IsNothing(arrFieldsAsArray) Then
            GetConnectionInfoData = rst
        Else
            ReDim arrFieldValues(UBound(arrFieldsAsArray))
            For LoopIdx = LBound(arrFieldsAsArray) To UBound(arrFieldsAsArray)
                ' This reads the current record without an EOF test, so ConnectionID must exist.
                arrFieldValues(LoopIdx) = rst.Fields(arrFieldsAsArray(LoopIdx)).Value
            Next
            rst.Close()
            GetConnectionInfoData = arrFieldValues
        End If
        rst = Nothing
    End Function

    ''' <summary>
    ''' Returns an open recordset of the display-column expression names (type eDisplay) in
    ''' sequence_id order. It uses the same join and order as GetReportColumnSourceNames, so row n
    ''' of each describes the same report column.
    ''' </summary>
    Public Function GetReportAliases(ByVal ReportID As Integer) As Object
        Dim SQL As String
        Dim rst As ADODB.Recordset

        SQL = "SELECT " & vbCrLf & _
        "expression.name AS expression_name " & vbCrLf & _
        "FROM report_entity " & vbCrLf & _
        "INNER JOIN expression  " & vbCrLf & _
        "ON report_entity.entity_id = expression.id " & vbCrLf & _
        "WHERE report_entity.report_id = " & ReportID & " " & vbCrLf & _
        "AND report_entity.report_entity_type_id = " & enumRptEntityGroups.eDisplay & " " & vbCrLf & _
        "ORDER BY report_entity.sequence_id "

        rst = GData.GetDataRecordset(SQL)
        GetReportAliases = rst
    End Function

    ''' <summary>
    ''' Same rows and order as GetReportAliases but returns expression.source. Pairing the two
    ''' recordsets row by row maps each alias to its source.
    ''' </summary>
    Public Function GetReportColumnSourceNames(ByVal ReportID As Integer) As Object
        Dim SQL As String
        Dim rst As ADODB.Recordset

        SQL = "SELECT " & vbCrLf & _
        "expression.source  " & vbCrLf & _
        "FROM report_entity " & vbCrLf & _
        "INNER JOIN expression  " & vbCrLf & _
        "ON report_entity.entity_id = expression.id " & vbCrLf & _
        "WHERE report_entity.report_id = " & ReportID & " " & vbCrLf & _
        "AND report_entity.report_entity_type_id = " & enumRptEntityGroups.eDisplay & " " & vbCrLf & _
        "ORDER BY report_entity.sequence_id "

        rst = GData.GetDataRecordset(SQL)
        GetReportColumnSourceNames = rst
    End Function



    ''' <summary>
    ''' Takes the largest sequence_id over every report_entity row, not just one report's rows.
    ''' </summary>
    Public Function GetMaxSequenceID() As Integer
        Dim v As Object

        v = GData.GetDataValue("SELECT MAX(sequence_id) FROM report_entity;")
        ' On an empty table MAX yields NULL, which is not numeric, so the function returns 0
        ' rather than failing.
        If IsNumeric(v) Then
            GetMaxSequenceID = v
        Else
            GetMaxSequenceID = 0
        End If
    End Function

    ''' <summary>
    ''' The table name is wrapped in brackets and the id is appended as a number. A Nothing result
    ''' from GData becomes an empty string, so callers always get a String.
    ''' </summary>
    Public Function GetEntityName(ByVal EntityTableName As String, ByVal ID As Integer) As String
        Dim sSQL As String
        Dim EntityName As Object

        sSQL = "SELECT name FROM [" & EntityTableName & "] WHERE id = " & ID

        EntityName = GData.GetDataValue(sSQL)
        If IsNothing(EntityName) Then
            GetEntityName = ""
        Else
            GetEntityName = EntityName
        End If
    End Function

    ''' <summary>
    ''' A TenantID of -1 searches all roles. Any other value restricts the search to roles linked to
    ''' that tenant through tenant_roles. TOP 1 keeps the result to a single id when names repeat,
    ''' and -1 is returned when nothing comes back.
    ''' </summary>
    Public Function GetRole(ByVal RoleName As String, Optional ByVal TenantID As Integer = -1) As Integer
        Dim SQL As String
        Dim RoleID As Object

        ' Doubling single quotes keeps the name a valid SQL literal, so O'Neil is sent as
        ' 'O''Neil'.
        RoleName = Replace(RoleName, "'", "''")

        If TenantID = -1 Then
            RoleID = GData.GetDataValue("SELECT TOP 1 id FROM [role] WHERE name = '" & RoleName & "'")
        Else
            RoleID = GData.GetDataValue("SELECT TOP 1 role.id FROM role INNER JOIN tenant_roles ON role.id = tenant_roles.role_id WHERE role.name = '" & RoleName & "' AND tenant_roles.tenant_id = " & TenantID)
        End If

        If IsNothing(RoleID) Then
            GetRole = -1
        Else
            GetRole = RoleID
        End If
    End Function

    Public Function GetCompanyName() As String
        Dim CompanyName As Object

        ' A NULL name is passed through MapNull with an empty-string fallback before it is
        ' returned.
        CompanyName = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
        GetCompanyName = CompanyName
    End Function

    Public Function GetOEMSolutionID() As Integer
        Dim OEMSolutionID As Object

        ' The master table is read only when the OEM feature flag is on. Otherwise, and also when
        ' the stored value is NULL, the result is -1.
        If FeatureSupported(eFeatureSupportFlags.eOEMSolutionSupported) Then
            OEMSolutionID = MapNull(GData.GetDataValue("SELECT oem_system_id FROM [master];"), -1)
        Else
            OEMSolutionID = -1
        End If
        GetOEMSolutionID = OEMSolutionID
    End Function

    Public Function IsCompanyCreated() As Boolean
        Dim Cnt As Integer
        ' COUNT over the company table, with NULL mapped to 0. Any row at all makes the result
        ' True.
        Cnt = MapNull(GData.GetDataValue("SELECT COUNT(*) FROM company;"), 0)
        IsCompanyCreated = (Cnt > 0)
    End Function

    ''' <summary>
    ''' Counts only eDisplay (type 2) entities, meaning the visible columns of one report.
    ''' </summary>
    Public Function GetRepColumnCount(ByVal RepID As Integer) As Integer
        Dim SQL As String
        Dim Cnt As Object
        SQL = "SELECT COUNT(*) FROM report_entity " & vbCrLf & _
        "WHERE report_id = " & RepID & vbCrLf & _
        "AND report_entity_type_id = " & enumRptEntityGroups.eDisplay & ";"

        Cnt = GData.GetDataValue(SQL)
        GetRepColumnCount = Cnt
    End Function

    ''' <summary>
    ''' Builds an array aligned with RepIDs, one display-column count per report. For example, {4,
    ''' 7} gives {count for 4, count for 7}.
    ''' </summary>
    Public Function GetUnionRepColumnCountArray(ByVal RepIDs As Object) As Object
        Dim arrOut As Object
        Dim LoopIdx As Integer

        ' The output is sized 0 to UBound of the input, matching input indexes when the input
        ' starts at 0.
        ReDim arrOut(UBound(RepIDs))
        For LoopIdx = LBound(RepIDs) To UBound(RepIDs)
            arrOut(LoopIdx) = GetRepColumnCount(RepIDs(LoopIdx))
        Next
        GetUnionRepColumnCountArray = arrOut
    End Function

    ''' <summary>
    ''' Only expressions whose use_filter is non-zero are returned. ReturnDescs picks names instead
    ''' of ids, and the two-column-free result from GetDataArray is flattened to one dimension by
    ''' Array2DTo1D.
    ''' </summary>
    Public Function GetContainerExpressions(ByVal ContainerID As Integer, Optional ByVal ReturnDescs As Boolean = False) As Object
        Dim SQL As String
        Dim ExpIDs As Object

        If ReturnDescs Then
            SQL = "SELECT name " & vbCrLf
        Else
            SQL = "SELECT id " & vbCrLf
        End If
        SQL = SQL & "FROM expression WHERE use_filter <> 0 AND container_id = " & ContainerID

        'Fetch as array
        ExpIDs = GData.GetDataArray(SQL)
        ExpIDs = Array2DTo1D(ExpIDs, -1)
        GetContainerExpressions = ExpIDs

    End Function

    Public Function GetReports(Optional ByVal FolderID As Integer = -1, Optional ByVal FieldNames As String = "") As Object
        Dim SQL As String
        Dim rst As Object

        ' An empty FieldNames falls back to id and name. Any caller-supplied list must use the rp
        ' alias because the FROM clause names report as rp.
        If FieldNames = "" Then FieldNames = "rp.ID , rp.Name"

        SQL = "SELECT " & FieldNames & " " & vbCrLf & _
        "FROM report rp "
        'and folder = -1 if roow node
        If FolderID <> -1 Then
            SQL = SQL & "INNER JOIN group_detail gd " & vbCrLf & _
            "ON rp.id = gd.member_id " & vbCrLf & _
            "WHERE gd.group_id = " & FolderID & vbCrLf
        End If
        SQL = SQL & " ORDER BY rp.name"

        'Return as array of data
        rst = GData.GetDataArray(SQL)
        GetReports = rst
    End Function

    ''' <summary>
    ''' A RequestID of -1 returns every request row. Otherwise only the matching row is returned,
    ''' always ordered by id, as an open recordset the caller must close.
    ''' </summary>
    Public Function GetRequest(Optional ByVal RequestID As Integer = -1) As ADODB.Recordset
        Dim SQL As String

        SQL = "SELECT * " & vbCrLf & _
        "FROM request "
        If RequestID <> -1 Then
            SQL = SQL & "WHERE id = " & RequestID & vbCrLf
        End If
        SQL = SQL & " ORDER BY id"

        GetRequest = GData.GetDataRecordset(SQL)


    End Function

    ''' <summary>
    ''' Switch returns the first table name whose condition is true. For Root and AdminRoot no
    ''' condition matches, so the result is Nothing.
    ''' </summary>
    Public Function GetMetaDataEntityName(ByVal ObjType As eMetaDataObjectType) As Object
        GetMetaDataEntityName = Switch( _
             ObjType = eMetaDataObjectType.ConnectionType, "connection_type", _
             ObjType = eMetaDataObjectType.Connection, "connection_info", _
             ObjType = eMetaDataObjectType.Container, "container", _
             ObjType = eMetaDataObjectType.Expression, "expression", _
             ObjType = eMetaDataObjectType.Folder, "groups", _
             ObjType = eMetaDataObjectType.Report, "report", _
             ObjType = eMetaDataObjectType.ReportEntity, "report_entity", _
             ObjType = eMetaDataObjectType.AdminConnection, "connection_info", _
             ObjType = eMetaDataObjectType.AdminContainer, "container", _
             ObjType = eMetaDataObjectType.AdminConnType, "connection_type")
    End Function

    Public Function GetRoleName(ByVal ID As Integer) As Object
        GetRoleName = GetEntityName("role", ID)
    End Function

    ''' <summary>
    ''' Uses the table name accesor as spelled. Like the neighbouring wrappers, it returns an empty
    ''' string when GetEntityName finds nothing.
    ''' </summary>
    Public Function GetLoginName(ByVal ID As Integer) As Object
        GetLoginName = GetEntityName("accesor", ID)
    End Function

    Public Function GetOCDName(ByVal ID As Integer) As Object
        GetOCDName = GetEntityName("acl", ID)
    End Function

    Public Function GetFCDName(ByVal ID As Integer) As Object
        GetFCDName = GetEntityName("fcl", ID)
    End Function

    ''' <summary>
    ''' Deletes every instance row for the report in a single ExecTransaction call.
    ''' </summary>
    Public Sub PurgeInstanceHistory(ByVal ReportID As Integer)
        Dim SQL As String

        SQL = "DELETE FROM instance WHERE report_id = " & ReportID
        GData.ExecTransaction(SQL)

    End Sub

    ''' <summary>
    ''' Returns DBNull.Value when no row matches. Otherwise it returns a two-slot array holding the
    ''' name in slot 0 and the pswd value in slot 1.
    ''' </summary>
    Public Function GetLoginDetails(ByVal LoginID As Integer) As Object
        Dim SQL As String
        Dim rst As ADODB.Recordset
        Dim arrData As Object
        arrData = DBNull.Value

        SQL = "SELECT * FROM accesor WHERE id = " & LoginID
        rst = GData.GetDataRecordset(SQL)

        With rst
            If Not (.EOF And .BOF) Then
                ReDim arrData(1)
                arrData(0) = .Fields("name").Value
                arrData(1) = .Fields("pswd").Value
            End If

            ' The recordset is closed only if it is still open, so a recordset the data layer left
            ' closed does not raise an error here.
            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                .Close()
            End If
        End With
        GetLoginDetails = arrData
        rst = Nothing
    End Function

    ''' <summary>
    ''' Returns the id of an unbarred accesor row matching the given filters, or 0 when none
    ''' matches.
    ''' </summary>
    Public Function GetLoginID(ByVal Name As String, Optional ByVal Pswd As String = "", Optional ByVal LoginType As PLLIB.eIxmerixWSLoginModes = -1, Optional ByVal TenantID As Integer = -1) As Integer
        Dim LoginID As Object
        Dim SQL1 As String
        Dim SQL2 As String
        Dim SQL3 As String

        Name = Replace(Name, "'", "''")
        Pswd = Replace(Pswd, "'", "''")

        ' Connector logins always compare the password and type, so an empty Pswd only matches a
        ' stored empty password.
        If LoginType = PLLIB.eIxmerixWSLoginModes.eLoginModeConnector Then
            SQL1 = "SELECT [accesor].id "
            SQL2 = "FROM [accesor] "
            SQL3 = "WHERE name = '" & Name & "' " & _
                    " AND Pswd = '" & Pswd & "' " & _
                    "AND type_id = " & LoginType & _
                    " AND barred = 0 "
        Else
            SQL1 = "SELECT [accesor].id "
            SQL2 = "FROM [accesor] "
            ' Other modes add the password test only when Pswd is non-empty, and the type test
            ' only when LoginType is not -1. For example, ("ann", "", -1) gives "WHERE name =
            ' 'ann' AND barred = 0".
            SQL3 = "WHERE name = '" & Name & "' " & _
                            IIf(Pswd > "", " AND Pswd = '" & Pswd & "'", "") & _
                            IIf(LoginType <> -1, " AND type_id = " & LoginType, "") & _
                            " AND barred = 0 "
        End If

        If TenantID <> -1 Then
            SQL2 = SQL2 & " INNER JOIN [tenant_accesors] ON [accesor].id = [tenant_accesors].accesor_id "
            SQL3 = SQL3 & " AND tenant_id = " & TenantID
        End If

        SQL1 = SQL1 & SQL2 & SQL3
        LoginID = GData.GetDataValue(SQL1)
        ' Both a Nothing result and a DBNull result map to 0, so callers can treat 0 as "no
        ' login".
        If IsNothing(LoginID) Or IsDBNull(LoginID) Then
            GetLoginID = 0
        Else
            GetLoginID = LoginID
        End If
    End Function

    ''' <summary>
    ''' Looks up a login seed left for this workstation, parent process and report. It returns its
    ''' accesor_id, or 0 when none is found, and can consume the seed.
    ''' </summary>
    Public Function GetLoginIDSeed(ByVal WSName As String, ByVal ParentProcID As Integer, ByVal ReportID As Integer, ByVal MaxAgeSeconds As Integer, ByVal DestroySeed As Boolean) As Integer
        Dim SQL As String
        Dim rst As ADODB.Recordset
        Dim WSTime As String

        ' Now is formatted as text so that it can be embedded as a date literal in the DATEDIFF
        ' call.
        WSTime = VB6.Format(Now, "DD-MMM-YYYY hh:mm:ss")

        'Extract oldest seed only
        SQL = "SELECT id,accesor_id FROM lseed WHERE " & vbCrLf & _
        " run_obj_id = " & ReportID & " AND " & vbCrLf & _
        " parent_proc_id = " & ParentProcID & " AND " & vbCrLf & _
        " ws_name = '" & Replace(WSName, "'", "''") & "' AND " & vbCrLf & _
        " DATEDIFF('s',ws_time,'" & WSTime & "') <= " & MaxAgeSeconds

        rst = GData.GetUpdateableRecordset(SQL, "")
        With rst
            If .EOF And .BOF Then
                'No seed, return 0
                GetLoginIDSeed = 0
            Else
                'Seed found, extract and delete it
                GetLoginIDSeed = .Fields("accesor_id").Value
                ' When DestroySeed is True, the row just read is deleted, so a second call with
                ' the same arguments returns 0 unless another seed exists.
                If DestroySeed = True Then
                    .Delete()
                    .Update()
                End If
            End If

            If .State = ADODB.ObjectStateEnum.adStateOpen Then
                .Close()
            End If
        End With
        rst = Nothing

    End Function

    ''' <summary>
    ''' Counts role_assign rows for the login. LoginID is ByRef but is only read.
    ''' </summary>
    Public Function GetRoleMemberShipCount(ByRef LoginID As Integer) As Integer
        Dim SQL As String

        SQL = "SELECT COUNT(*) FROM role_assign WHERE accesor_id = " & LoginID

        GetRoleMemberShipCount = GData.GetDataValue(SQL)
    End Function

    Public Function GetWorkstationNames() As Object
        Dim SQL As String
        Dim rst As Object

        SQL = "SELECT name FROM [licence]"
        ' The license names come back as a two-dimensional array and are flattened only when
        ' GetDataArray actually returned an array. Otherwise its result is passed through
        ' unchanged.
        rst = GData.GetDataArray(SQL)
        If IsArray(rst) Then
            rst = Array2DTo1D(rst, -1)
        End If
        GetWorkstationNames = rst
    End Function

    ''' <summary>
    ''' Rewrites the placeholder names in caller SQL into real table names. Entry i of the first
    ''' array is replaced with entry i of the second, so both arrays must stay the same length and
    ''' in step.
    ''' </summary>
    Public Function MetaDataEntitySubstitute(ByVal SQL As String) As Object

        Dim arrMetaDataTables(), arrSubs() As Object
        Dim LoopIdx As Integer

        arrMetaDataTables = New Object(){"MB_SEC_LOGIN", _
                                         "MB_SEC_ACE", _
                                         "MB_SEC_ACL", _
                                         "MB_BRAND", _
                                         "MB_COMPANY", _
                                         "MB_DB_CONN", _
                                         "MB_DB_CONN_TYPE", _
                                         "MB_CONT", _
                                         "MB_EXPR", _
                                         "MB_SEC_FCE", _
                                         "MB_SEC_FCL", _
                                         "MB_FOLDER_ASSIGN", _
                                         "MB_FOLDER", _
                                         "MB_INST", _
                                         "MB_WS_LIC", _
                                         "MB_LSEED", _
                                         "MB_MASTER", _
                                         "MB_PVS", _
                                         "MB_REP", _
                                         "MB_REP_ENT", _
                                         "MB_REP_ENT_TYPE", _
                                         "MB_RQ", _
                                         "MB_RQ_ARCHIVE", _
                                         "MB_SEC_ROLE"}
        arrSubs = New Object(){"accessor", _
                               "ace", _
                               "acl", _
                               "brand_config", _
                               "company", _
                               "connection_info", _
                               "connection_type", _
                               "container", _
                               "expression", _
                               "fce", _
                               "fcl", _
                               "group_detail", _
                               "groups", _
                               "instance", _
                               "license", _
                               "lseed", _
                               "master", _
                               "pvs_dbname_lookup", _
                               "report", _
                               "report_entity", _
                               "report_entity_type", _
                               "request", _
                               "request_archive", _
                               "role"}
        ' Replace matches substrings and runs in array order, so when one token begins another,
        ' the order decides the outcome. For example, MB_FOLDER_ASSIGN comes before MB_FOLDER, so
        ' it becomes group_detail rather than groups_ASSIGN.
        For LoopIdx = LBound(arrMetaDataTables) To UBound(arrMetaDataTables)
            SQL = Replace(SQL, arrMetaDataTables(LoopIdx), arrSubs(LoopIdx))
        Next
        MetaDataEntitySubstitute = SQL

    End Function

    Public Function GetReportCode(ByVal ReportID As Integer) As String
        ' The report_code is read by id, and NULL or missing values map to an empty string.
        GetReportCode = MapNull(GData.GetDataValue("SELECT report_code FROM [report] WHERE id = " & ReportID), "")
    End Function

    Public Function GetReportID(ByVal ReportCode As String) As Integer
        ' Min(id) picks the lowest id when several reports share a code. MIN over no rows gives
        ' NULL, which maps to 0.
        GetReportID = MapNull(GData.GetDataValue("SELECT Min(id) FROM [report] WHERE report_code = '" & Replace(ReportCode, "'", "''") & "'"), 0)
    End Function

    Public Function DoesReportExist(ByVal ID As Integer) As Boolean
        Dim Cnt As Integer

        ' COUNT(id) for one id yields 0 or more, and any count above 0 means the report exists.
        Cnt = MapNull(GData.GetDataValue("SELECT COUNT(id) FROM [report] WHERE id = " & ID & ""), 0)
        DoesReportExist = (Cnt > 0)
    End Function

    Public Function GetReportNameFromCode(ByVal ReportCode As String) As String
        ' TOP 1 returns one name even when the code is shared, or an empty string if none match.
        GetReportNameFromCode = MapNull(GData.GetDataValue("SELECT Top 1 name FROM [report] WHERE report_code = '" & Replace(ReportCode, "'", "''") & "'"), "")
    End Function

    Public Function GetReportIDFromName(ByVal ReportName As String) As Integer
        GetReportIDFromName = MapNull(GData.GetDataValue("SELECT Min(id) FROM [report] WHERE name = '" & Replace(ReportName, "'", "''") & "'"), 0)
    End Function

    Public Function GetReportIDFromFunctionalGUID(ByVal GUID As String) As Integer
        GetReportIDFromFunctionalGUID = MapNull(GData.GetDataValue("SELECT Min(id) FROM [report] WHERE functional_guid = '" & Replace(GUID, "'", "''") & "'"), 0)
    End Function

    ''' <summary>
    ''' A TenantID of -1 lists all login names. Otherwise only logins linked to that tenant are
    ''' listed. Both are ordered by accesor id and flattened unless GetDataArray returned Nothing.
    ''' </summary>
    Public Function GetLoginNames(Optional ByVal TenantID As Integer = -1) As Object
        Dim LoginNames As Object

        If Not IsArray(LoginNames) Then
            If TenantID = -1 Then
                LoginNames = GData.GetDataArray("SELECT name FROM accesor ORDER BY id")
            Else
                LoginNames = GData.GetDataArray("SELECT accesor.name FROM accesor INNER JOIN tenant_accesors ON accesor.id = tenant_accesors.accesor_id WHERE tenant_accesors.tenant_id = " & TenantID & " ORDER BY accesor.id")
            End If
            If Not (IsNothing(LoginNames)) Then
                LoginNames = Array2DTo1D(LoginNames, -1)
            End If
        End If
        GetLoginNames = LoginNames

    End Function

    Public Function GetPassThroughVarType(ByVal code As String, ByVal ContainerID As Integer) As Integer
        '1=string
        '2 = int
        '3 = date time
        '4=numeric
        '5=money

        GetPassThroughVarType = MapNull(GData.GetDataValue("SELECT MAX(adType) FROM expression WHERE Source = '" & Replace(code, "'", "''") & "' And container_id = " & ContainerID), 0)
    End Function

    Public Function GetReportCount(Optional ByVal ReportCodeWildCard As String = "") As Integer
        Dim SQL As String
        SQL = "SELECT COUNT(*) FROM report "
        ' The pattern goes into LIKE unchanged apart from quote doubling, so the caller supplies
        ' any wildcard characters. An empty pattern counts every report.
        If ReportCodeWildCard > "" Then
            SQL = SQL & "WHERE report_code like '" & Replace(ReportCodeWildCard, "'", "''") & "'"
        End If
        GetReportCount = GData.GetDataValue(SQL)
    End Function

    Public Function GetConnectionID(ByVal ConnectionName As String) As Integer
        ' The lowest matching connection id is returned, or 0 when no connection has that name.
        GetConnectionID = MapNull(GData.GetDataValue("SELECT Min(id) FROM [connection_info] WHERE name = '" & Replace(ConnectionName, "'", "''") & "'"), 0)
    End Function

    ''' <summary>
    ''' Clears the report's SDK-availability flag column to 0 for one report id.
    ''' </summary>
    Public Sub SwitchOffReportAvailableViaSDKFlag(ByVal ReportID As Integer)
        Dim SQL As String
        SQL = "UPDATE report SET show_in_pastel = 0 WHERE id = " & ReportID
        GData.ExecTransaction(SQL)
    End Sub

    Public Function GetFolderIDFromName(ByVal FolderName As String) As Integer
        ' The lowest id in groups with that name is returned, or 0 when none exists.
        GetFolderIDFromName = MapNull(GData.GetDataValue("SELECT Min(id) FROM [groups] WHERE name = '" & Replace(FolderName, "'", "''") & "'"), 0)
    End Function

    Public Sub ChangeReportType(ByVal ReportID As Integer, ByVal NewType As Integer)
        Dim SQL As String
        ' NewType is written as-is into the consolidator column.
        SQL = "UPDATE report SET consolidator = " & NewType & " WHERE id = " & ReportID
        GData.ExecTransaction(SQL)

    End Sub


    Public Sub ChangeReportFunctionalGUID(ByVal ReportID As Integer, ByVal GUID As String)
        Dim SQL As String
        SQL = "UPDATE report SET functional_guid = '" & Replace(GUID, "'", "''") & "' WHERE id = " & ReportID
        GData.ExecTransaction(SQL)

    End Sub

    Public Sub ChangeReportCode(ByVal ReportID As Integer, ByVal ReportCode As String)
        Dim SQL As String
        SQL = "UPDATE report SET report_code = '" & Replace(ReportCode, "'", "''") & "' WHERE id = " & ReportID
        GData.ExecTransaction(SQL)

    End Sub

    Public Function DoesContainerExist(ByVal Name As String) As Boolean
        Dim Count As Integer
        ' The count of containers with exactly that name, and any match returns True.
        Count = GData.GetDataValue("SELECT COUNT(*) FROM [container] WHERE name = '" & Replace(Name, "'", "''") & "'")
        DoesContainerExist = (Count > 0)
    End Function

    ''' <summary>
    ''' The version is written as text into node_name on every master row, because the UPDATE has no
    ''' WHERE clause. For example, 12 is stored as '12'.
    ''' </summary>
    Public Sub SetMetadataReportSetVersion(ByVal ReportSetVer As Integer)
        Dim SQL As String
        SQL = "UPDATE master SET node_name = '" & ReportSetVer & "'"
        GData.ExecTransaction(SQL)
    End Sub

    Public Function GetMetadataReportSetVersion() As Integer
        Dim SQL As String
        ' Reads the stored text back with Min. MapNull turns NULL into 0 before it is converted to
        ' the Integer result.
        SQL = "SELECT Min(node_name) FROM [master]"
        GetMetadataReportSetVersion = MapNull(GData.GetDataValue(SQL), 0)
    End Function


    ''' <summary>
    ''' Repoints every entity of the union report whose entity_id equals the old child. For example,
    ''' (10, 3, 8) changes entity_id 3 to 8 on all rows of report 10.
    ''' </summary>
    Public Sub UpdateUnionRepChildLink(ByVal UnionReportID As Integer, ByVal OldChildReportID As Integer, ByVal NewChildReportID As Integer)
        Dim SQL As String
        SQL = "UPDATE report_entity SET entity_id = " & NewChildReportID & " WHERE report_id = " & UnionReportID & " AND entity_id = " & OldChildReportID
        GData.ExecTransaction(SQL)
    End Sub

    Public Function IsETLUsagePermitted(ByVal LoginID As Integer) As Boolean
        'This is controlled vi role details field 3
        ' 0 = not permitted for this logon
        ' 1 = permitted for this logon
        Dim SQL As String
        Dim rst As Integer

        ' MAX over all roles assigned to the login, so one role with extra_3 = 1 grants access. A
        ' login with no roles gives NULL, which maps to 0, meaning False.
        SQL = "SELECT MAX(role.extra_3) FROM ((accesor INNER JOIN role_assign ON accesor.id = role_assign.accesor_id)INNER JOIN  role ON role.id = role_assign.role_id)WHERE accesor.ID = " & LoginID
        With GData
            rst = MapNull(.GetDataValue(SQL), 0)
        End With
        IsETLUsagePermitted = rst <> 0

    End Function

    Public Function IsOLAPUsagePermitted(ByVal LoginID As Integer) As Boolean
        'This is controlled vi role details field 2
        '0 = not permitted for this logon
        '1 = permitted for this logon
        Dim SQL As String
        Dim rst As Integer

        ' Same rule as IsETLUsagePermitted but reads extra_2. Any assigned role with a non-zero
        ' value permits use.
        SQL = "SELECT MAX(role.extra_2) FROM ((accesor INNER JOIN role_assign ON accesor.id = role_assign.accesor_id)INNER JOIN  role ON role.id = role_assign.role_id)WHERE accesor.ID = " & LoginID
        With GData
            rst = MapNull(.GetDataValue(SQL), 0)
        End With
        IsOLAPUsagePermitted = rst <> 0
    End Function

    Public Function DoesTenantExist(ByVal TenantCode As String) As Boolean
        Dim Outp As Integer

        ' An empty code skips everything and leaves the result at its default False. When tenancy
        ' is unsupported, the count is forced to 0, which also gives False.
        If TenantCode > "" Then

            If FeatureSupported(eFeatureSupportFlags.eTenancy) Then
                Outp = GData.GetDataValue("SELECT COUNT(*) FROM tenant WHERE code = '" & CleanSQLParam(TenantCode) & "'")
            Else
                Outp = 0
            End If

            DoesTenantExist = Outp > 0
        End If
    End Function

    Public Function CreateTenant(ByVal TenantCode As String)
        Dim SQL As String

        ' The tenant code is stored as both code and name.
        SQL = "INSERT INTO tenant (" & _
              "code, " & _
              "name) " & _
              "VALUES (" & _
              "'" & CleanSQLParam(TenantCode) & "', " & _
              "'" & CleanSQLParam(TenantCode) & "')"

        GData.ExecTransaction(SQL)
    End Function

    Public Sub PurgetenantConnectionCache(Optional ByVal TenantID As Integer = -1)

        Dim SQL As String
        ' A TenantID of -1 clears the whole connection cache. Otherwise only that tenant's rows
        ' are deleted.
        If TenantID = -1 Then
            SQL = "DELETE FROM tenant_conn_cache"
        Else
            SQL = "DELETE FROM tenant_conn_cache WHERE tenant_id = " & TenantID
        End If
        GData.ExecTransaction(SQL)

    End Sub

    ''' <summary>
    ''' Creates a late-bound COM object from its ProgID and sets EntryPassword before handing it
    ''' back, so callers receive it ready to use.
    ''' </summary>
    Public Function GetBICoreObject() As Object
        Dim objBICore As Object
        objBICore = CreateObject("ALBICORE.BICore")
        objBICore.EntryPassword = "<BICORE_ENTRY_PASSWORD>"
        GetBICoreObject = objBICore
    End Function

    Public Function GetTenantIDFromCode(ByVal TenantCode As String) As Integer
        ' Returns -1, not 0, when no tenant has the code, matching the -1 convention used for
        ' TenantID parameters elsewhere in this module.
        GetTenantIDFromCode = MapNull(GData.GetDataValue("SELECT TOP 1 id FROM tenant WHERE code = '" & CleanSQLParam(TenantCode) & "'"), -1)
    End Function

    ''' <summary>
    ''' Returns one column of tenant_conn_cache joined to tenant. It covers all rows, or only those
    ''' whose db_catalog is in the comma-separated NamedList.
    ''' </summary>
    Public Function GetTenantListDetails(ByVal DetailField As Object, Optional ByVal NamedList As String = "") As Object
        Dim arrData As Object
        Dim SQL As String
        If NamedList > "" Then
            Dim items As Object
            items = GetArratListOFTenantsFromString(NamedList)
            Dim LoopIdx As Integer
            ' Each name is cleaned and quoted before joining, so "a,b" becomes "'a','b'", giving
            ' "WHERE db_catalog in ('a','b')" ordered by db_catalog. The unfiltered query has no
            ' ORDER BY.
            For LoopIdx = LBound(items) To UBound(items)
                items(LoopIdx) = "'" & CleanSQLParam(items(LoopIdx)) & "'"
            Next
            NamedList = Array1DToString(items, ",", True, False)
        End If
        If NamedList = "" Then
            ' DetailField is placed inside brackets as a column name. GetTenantNames passes "name"
            ' and GetTenantCatalogs passes "db_catalog".
            SQL = "SELECT " & " [" & DetailField & "] FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id "
        Else
            SQL = "SELECT " & " [" & DetailField & "] FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id WHERE db_catalog in (" & NamedList & ") "
            SQL = SQL & " ORDER BY db_catalog "
        End If

        arrData = GData.GetDataArray(SQL)
        If IsArray(arrData) Then arrData = Array2DTo1D(arrData, -1)
        GetTenantListDetails = arrData
    End Function

    Public Function GetArratListOFTenantsFromString(ByVal NamedList As String) As Object
        GetArratListOFTenantsFromString = GetArrayListFromCSVString(NamedList)
    End Function

    Public Function GetTenantNames(Optional ByVal NamedList As String = "") As Object
        GetTenantNames = GetTenantListDetails("name", NamedList)
    End Function

    Public Function GetTenantCatalogs(Optional ByVal NamedList As String = "") As Object
        GetTenantCatalogs = GetTenantListDetails("db_catalog", NamedList)
    End Function

    Public Function GetTenantCatalog(ByVal TenantName As String) As String
        Dim SQL As String
        ' The WHERE test on tenant.name drops cache rows that have no tenant, and TOP 1 returns
        ' one catalog even if the tenant has several.
        SQL = "SELECT TOP 1 db_catalog FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id WHERE tenant.name = '" & Replace(TenantName, "'", "''") & "'"
        GetTenantCatalog = GData.GetDataValue(SQL)

    End Function

    ''' <summary>
    ''' Collects the distinct upper-case view names that containers on a connection create in their
    ''' pre-use scripts. Column 0 of the array is the container id and column 1 is the script.
    ''' </summary>
    Public Function GetMetaDataCreatedViewList(ByVal ConnectionID As Integer) As Object
        Dim rst, arr As Object
        Dim code As String
        Dim P1 As Integer
        Dim LoopIdx As Integer

        rst = GData.GetDataArray("SELECT id, exec_pre_use_script FROM [container] WHERE exec_pre_use_script IS NOT NULL AND connection_info_id = " & ConnectionID)

        If IsArray(rst) Then
            For LoopIdx = LBound(rst, 2) To UBound(rst, 2)
                rst(1, LoopIdx) = UCase(rst(1, LoopIdx))

                ' One Replace pass shrinks each run of spaces only partly: four spaces become two.
                ' A second pass after line breaks become spaces shrinks the runs again, so "CREATE
                ' VIEW" split across spacing still matches.
                rst(1, LoopIdx) = Replace(rst(1, LoopIdx), "  ", " ")
                rst(1, LoopIdx) = Replace(rst(1, LoopIdx), vbCrLf, " ")
                rst(1, LoopIdx) = Replace(rst(1, LoopIdx), "  ", " ")

                ' Only the first CREATE VIEW in each script is examined.
                P1 = InStr(rst(1, LoopIdx), "CREATE VIEW")
                If P1 > 0 Then
                    ' Skips the 11 characters of "CREATE VIEW" plus one separator. For "CREATE
                    ' VIEW "SALES_V" AS ...", code starts at the opening quote, Left keeps
                    ' "SALES_V" plus its trailing space, and Trim and quote removal leave SALES_V.
                    code = Mid(rst(1, LoopIdx), P1 + Len("CREATE VIEW") + 1)
                    P1 = InStr(code, Space(1))
                    If P1 > 0 Then
                        code = Left(code, P1)
                    End If
                    code = Trim(code)
                    code = Replace(code, Chr(34), "")
                    code = UCase(code)
                    'add to array
                    If Not IsIn(arr, code) Then
                        arr = AddToArray(arr, code)
                    End If
                End If
            Next
            GetMetaDataCreatedViewList = arr
        End If

    End Function

    ''' <summary>
    ''' Counts eCubeDefDimension (13) entities of one cube definition, with NULL mapped to 0.
    ''' </summary>
    Public Function GetCubeDefDimensionCount(ByVal CubeDefID As Integer) As Object

        GetCubeDefDimensionCount = MapNull(GData.GetDataValue("SELECT COUNT(*) FROM report_entity WHERE report_entity_type_id = " & enumRptEntityGroups.eCubeDefDimension & " AND report_id = " & CubeDefID), 0)

    End Function

    Public Function GetReportFolderID(ByVal ReportID As Integer) As Integer
        Dim SQL As String
        'Currently a report can only be assigned to 0 or 1 folder
        SQL = "SELECT group_id from group_detail where member_type = 1 and member_id = " & ReportID
        GetReportFolderID = GData.GetDataValue(SQL)
    End Function

    ''' <summary>
    ''' Produces an independent copy of a recordset by saving it in ADTG format to a uniquely named
    ''' temporary file and reopening that file with the MSPersist provider. By default it then
    ''' closes the source, setting the caller's ByRef variable to Nothing.
    ''' </summary>
    Private Function CloneRecordsetViaTempFile(ByRef rstX As ADODB.Recordset, Optional ByVal CloseSourceRecordsetOncomplete As Boolean = True) As ADODB.Recordset


        On Error GoTo ErrHandler

        Dim strFile As String
        Dim rstOut As ADODB.Recordset

        '- Create Temp File name, Save it there and re-open it in the output reocordset.

        strFile = GetGUID()
        ' A GUID file name in the Windows temp folder keeps concurrent calls from writing to the
        ' same file.
        strFile = WrapPath(WinTempPath) & strFile & ".tmp"
        rstX.Save(strFile, ADODB.PersistFormatEnum.adPersistADTG)
        rstOut = New ADODB.Recordset
        rstOut.Open(strFile, "Provider=MSPersist", ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockOptimistic, -1)
        '- Clean up temp file
        Kill(strFile)

        If CloseSourceRecordsetOncomplete Then
            rstX.Close()
            rstX = Nothing
        End If

        CloneRecordsetViaTempFile = rstOut
        Exit Function

ErrHandler:
        'Write to Application Specific Error Log 
        Dim strErrDescription As String
        strErrDescription = Err.Description
        ' Any failure in saving, opening or deleting raises the ERROR_CACHING_DATA application
        ' error, carrying the error description and the temp file path.
        GLOB.AXLentAdmin.Errors("ERROR_CACHING_DATA").RaiseMe(New Object() {strErrDescription, strFile})
    End Function

    ''' <summary>
    ''' FieldName is inserted without brackets, so it can be a column name or an expression.
    ''' MapEmptyOrNullValue is returned both when GData gives Nothing and, through MapNull, when the
    ''' stored value is NULL.
    ''' </summary>
    Public Function GetEntityValue(ByVal EntityTableName As String, ByVal FieldName As String, ByVal EntityID As Integer, Optional ByVal MapEmptyOrNullValue As Object = "") As String
        Dim sSQL As String
        Dim Ret As Object

        sSQL = "SELECT " & FieldName & " FROM [" & EntityTableName & "] WHERE id = " & EntityID

        Ret = GData.GetDataValue(sSQL)
        If IsNothing(Ret) Then
            GetEntityValue = MapEmptyOrNullValue
        Else
            GetEntityValue = MapNull(Ret, MapEmptyOrNullValue)
        End If
    End Function

End Module
End Namespace
