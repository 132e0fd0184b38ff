' Discovers and describes database structure: it lists the tables, views or OLAP objects on an ADO
' connection, lists the columns of a table, join expression or query, and builds fixed table lists
' for sources that cannot report their own schema. Most listings are returned as client-built,
' disconnected ADO Recordsets with a 1-based "id" column first, so callers get one layout whether
' rows came from OpenSchema, a zero-row query, a resource string or a planner object. Column
' listings share one layout whose FQD_COLUMN_SOURCE is a dialect-quoted "table.column" built by
' SQLWrap. FROM-clause text is split into table expressions by StripTablesFromSource, and
' StripOutTable or StripOutAlias then reduce each one to a table name or an alias.
Imports System.Reflection

Module modShema
''' <summary>
''' ODBC escape templates. The YYYY-MM-DD and hh:mm:ss parts are literal text, and nothing in this
''' module substitutes them.
''' </summary>
Public Const ANSI_92_HOLDER As String = "ANSI92"
Public Const SQL_92_DATE_ESCAPE_SEQ As String = "{d 'YYYY-MM-DD'}"
Public Const SQL_92_TIME_ESCAPE_SEQ As String = "{t 'hh:mm:ss'}"
Public Const SQL_92_DATETIME_ESCAPE_SEQ As String = "{ts 'YYYY-MM-DD hh:mm:ss'}"
''' <summary>
''' Opens the chosen schema rowset, filters it to the wanted container kind, then copies every
''' visible row into a new recordset that adds an "id" column. The copy is needed because a
''' provider's schema rowset cannot take an extra column. The source rowset is closed before
''' returning, so the returned recordset is independent of the connection.
''' </summary>
Public Function GetDataContainer(ByRef Connection As ADODB.Connection, Optional ByVal eTType As CXLentContainer.eContainerTypes = -1, Optional SchemaType As CXLentSchema.eSchemaType = -1, Optional Constraints As Object = Nothing) As ADODB.Recordset
'----
'DESC: 1. Return an ADO Rowset containing a list of Tables for a given Connection
'----
    Dim rsInput As ADODB.Recordset, rs As ADODB.Recordset, objField As ADODB.Field, idx As Integer
    
    ' Catalogs, cubes, dimensions and measures are OLAP schema requests and honour Constraints.
    ' Every other SchemaType, including the default -1, falls through to the plain tables rowset,
    ' which is opened with no restrictions.
    If IsIn(New Object() {CXLentSchema.eSchemaType.eCatalogs, CXLentSchema.eSchemaType.eCubes, CXLentSchema.eSchemaType.eDimensions, CXLentSchema.eSchemaType.eMeasures}, SchemaType) Then
        Select Case SchemaType
            Case CXLentSchema.eSchemaType.eCatalogs
                rsInput = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaCatalogs, Constraints, Missing.Value)
            Case CXLentSchema.eSchemaType.eCubes
                rsInput = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaCubes, Constraints, Missing.Value)
            Case CXLentSchema.eSchemaType.eDimensions
                rsInput = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaDimensions, Constraints, Missing.Value)
            Case CXLentSchema.eSchemaType.eMeasures
                rsInput = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaMeasures, Constraints, Missing.Value)
        End Select
    Else
        rsInput = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaTables, Missing.Value, Missing.Value)
    End If
        
    '[2005-02-09] Filter to Tables & Views (System Tables are not included)
    If eTType = -1 And Not IsIn(New Object() {CXLentSchema.eSchemaType.eCatalogs, CXLentSchema.eSchemaType.eCubes, CXLentSchema.eSchemaType.eDimensions, CXLentSchema.eSchemaType.eMeasures}, SchemaType) Then
        rsInput.Filter = "TABLE_TYPE = 'TABLE' OR TABLE_TYPE = 'VIEW'"
    ElseIf eTType = CXLentContainer.eContainerTypes.eTable Then
        rsInput.Filter = "TABLE_TYPE = 'TABLE'"
    ElseIf eTType = CXLentContainer.eContainerTypes.eView Then
        rsInput.Filter = "TABLE_TYPE = 'VIEW'"
    End If

    ' The new recordset copies the name, type, size and attributes of each source field, so its
    ' columns match the provider's rowset exactly, with "id" added in front.
    rs = New ADODB.Recordset
    rs.Fields.Append("id", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldIsNullable)
    For Each objField In rsInput.Fields
        rs.Fields.Append(objField.Name, objField.Type, objField.DefinedSize, objField.Attributes)
    Next
    ' A recordset with no source or connection opens as an in-memory, client-side rowset, which is
    ' what allows AddNew on the appended fields.
    rs.Open(, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockUnspecified)
    idx = 0
    ' Filter limits navigation to the matching rows, so only those rows are copied. The ids are
    ' assigned consecutively from 1 in the order the provider returns the rows.
    Do While Not rsInput.EOF
        idx = idx + 1
        rs.AddNew()
        rs.Fields("id").Value = idx
        For Each objField In rsInput.Fields
            rs.Fields(objField.Name).Value = objField.Value
        Next
        rs.Update()
        rsInput.MoveNext()
    Loop
    GetDataContainer = rs
    rsInput.Close()
    rsInput = Nothing
    
End Function

''' <summary>
''' Each version-specific list is read from a comma-separated string resource chosen by a numeric
''' ID. The v15 and v20 functions reuse the same resource ID as v14, so all three return identical
''' lists.
''' </summary>
Function GetSage50v13Tables() As ADODB.Recordset
    GetSage50v13Tables = GetDummyTableListFromResourceString(50013)
End Function

Function GetSage50v14Tables() As ADODB.Recordset
    GetSage50v14Tables = GetDummyTableListFromResourceString(50014)
End Function

Function GetSage50v15Tables() As ADODB.Recordset
    GetSage50v15Tables = GetDummyTableListFromResourceString(50014)
End Function

Function GetSage50v20Tables() As ADODB.Recordset
    GetSage50v20Tables = GetDummyTableListFromResourceString(50014)
End Function

''' <summary>
''' Fetches the table names from the planner, joins them with commas, and re-splits them through
''' GetDummyTableListFromString, so the result has the same tables-rowset layout as the other fixed
''' lists.
''' </summary>
Function GetRESTAPITables(ByRef SQLPlanner As Object) As ADODB.Recordset
'----
'Get the list of RESTAPI tables from the SQLPlanner DB
'----
Dim arrReturn As String(), strTableList As String
    arrReturn = SQLPlanner.GetTableNames("")
    strTableList = Array1DToString(arrReturn, ",", False, False)
    GetRESTAPITables = GetDummyTableListFromString(strTableList)
End Function

''' <summary>
''' Builds the standard column-listing layout from the planner's field lists, one row per field of
''' each named table. The ids run on across tables, so two tables with 3 and 2 fields give ids 1 to
''' 5. Catalog and schema are left empty, and adType is always written as 1.
''' </summary>
Function GetRESTAPIFields(ByRef SQLPlanner As CSQLPlanner, arrTables As Object) As Object
'----
'NB All this really ought to be OO per data source (arguably I've misattributed columns to the Sage Engine)
'Columns: adType   COLUMN_NAME    BASETABLENAME
'----
Dim rs As New ADODB.Recordset, idx As Integer, i As Integer, J As Integer, arrFields As Object, strTableName As String
    
    With rs.Fields
        .Append("id", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("COLUMN_NAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("adType", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("BASECATALOGNAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASESCHEMANAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASETABLENAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASECOLUMNNAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("FQD_COLUMN_SOURCE", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
    End With
    rs.Open(, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockUnspecified)
    
    idx = 0
    For i = LBound(arrTables) To UBound(arrTables)
        strTableName = arrTables(i)
        ' Square brackets are stripped before asking the planner for field names. For example,
        ' "[Orders]" is looked up as "Orders", and its field "Total" gets the FQD_COLUMN_SOURCE
        ' "Orders.Total", with no dialect quoting.
        strTableName = Replace(strTableName, "[", "")
        strTableName = Replace(strTableName, "]", "")
        arrFields = SQLPlanner.GetAPIFieldNames(strTableName)
        For J = LBound(arrFields) To UBound(arrFields)
            idx = idx + 1
            rs.AddNew()
            rs.Fields("id").Value = idx
            rs.Fields("BASETABLENAME").Value = MapNull(strTableName, "")
            rs.Fields("adType").Value = 1
            rs.Fields("BASECOLUMNNAME").Value = MapNull(arrFields(J), "")
            rs.Fields("FQD_COLUMN_SOURCE").Value = MapNull(strTableName, "") & "." & MapNull(arrFields(J), "")
            rs.Fields("COLUMN_NAME").Value = MapNull(arrFields(J), "")
            rs.Update()
        Next
    Next
    GetRESTAPIFields = rs
    rs = Nothing
    
End Function

''' <summary>
''' Builds a recordset shaped like the ADO tables schema rowset so that callers can treat a fixed
''' name list like a real schema listing. Only id, TABLE_NAME and TABLE_TYPE are filled in. For
''' example, "A,B" gives two rows, (1, A, TABLE) and (2, B, TABLE), and the other columns stay null.
''' </summary>
Function GetDummyTableListFromString(TableList As String) As ADODB.Recordset
    
    Dim arr As Object, rs As ADODB.Recordset, idx As Integer, L As Integer
    
    arr = Split(TableList, ",")
    rs = New ADODB.Recordset
    rs.Fields.Append("id", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_CATALOG", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_SCHEMA", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_NAME", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_TYPE", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_GUID", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("Description", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_PROPID", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("DATE_CREATED", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("DATE_MODIFIED", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Open(, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockUnspecified)
    idx = 0
    
    For L = LBound(arr) To UBound(arr)
        idx = idx + 1
        rs.AddNew()
        rs.Fields("id").Value = idx
        rs.Fields("TABLE_NAME").Value = arr(L)
        rs.Fields("TABLE_TYPE").Value = "TABLE"
        rs.Update()
    Next
    GetDummyTableListFromString = rs
    rs = Nothing
    
End Function

''' <summary>
''' Same construction as GetDummyTableListFromString, but the comma list is read from the project
''' resources under the key "str" plus the ID. For example, 50013 is looked up as "str50013".
''' </summary>
Function GetDummyTableListFromResourceString(StringResourceID As Integer) As ADODB.Recordset
    
    Dim arr As Object, strString As String, rs As ADODB.Recordset, idx As Integer, L As Integer
    
    strString = My.Resources.ResourceManager.GetString(("str" & CStr(StringResourceID)))
    arr = Split(strString, ",")
    rs = New ADODB.Recordset
    rs.Fields.Append("id", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_CATALOG", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_SCHEMA", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_NAME", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_TYPE", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_GUID", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("Description", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("TABLE_PROPID", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("DATE_CREATED", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Fields.Append("DATE_MODIFIED", ADODB.DataTypeEnum.adVarChar, 255, ADODB.FieldAttributeEnum.adFldIsNullable)
    rs.Open(, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockUnspecified)
    idx = 0
    
    For L = LBound(arr) To UBound(arr)
        idx = idx + 1
        rs.AddNew()
        rs.Fields("id").Value = idx
        rs.Fields("TABLE_NAME").Value = arr(L)
        rs.Fields("TABLE_TYPE").Value = "TABLE"
        rs.Update()
    Next
    GetDummyTableListFromResourceString = rs
    rs = Nothing
    
End Function

''' <summary>
''' Lists the columns of a FROM-style container expression, asking the user which tables to include
''' when the expression names more than one. Each chosen table is described through the provider's
''' columns schema. If that fails or returns nothing, the code falls back to a zero-row SELECT and
''' reads the field metadata instead. When a planner object is supplied, the planner describes the
''' fields instead of the connection.
''' </summary>
Function GetFieldsII(ByRef Connection As ADODB.Connection, ContainerName As String, ContainerType As CXLentContainer.eContainerTypes, SQLStandardID As Integer, Optional ByVal GetByDirectQuery As Boolean = False, Optional SQLPlannerObject As CSQLPlanner = Nothing) As ADODB.Recordset
'----
'DESC: Returns a Recordset listing the Field Names and Types for a given recordset
'----

Dim Result As ADODB.Recordset, rs As ADODB.Recordset, res As String, i As Integer, _
    asTables As Object, strTableName As String, _
    j As Object, bIsWhere As Boolean, objField As ADODB.Field, strComment As String, _
    strFieldSource As String, idx As Integer, uFields As Object, _
    bIsError As Boolean, SpecCriteria As Object

    'Added BaseCatalogName, BaseSchemaName, BaseTableName, BaseColumnName
    Result = New ADODB.Recordset
    
    With Result.Fields
        .Append("id", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("COLUMN_NAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("adType", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("BASECATALOGNAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASESCHEMANAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASETABLENAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASECOLUMNNAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("FQD_COLUMN_SOURCE", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
    End With
    
    ' The -1 values ask for the default cursor and lock types, so this opens as an empty,
    ' in-memory recordset ready for AddNew.
    Result.Open(, , -1, -1)
    asTables = StripTablesFromSource(ContainerName, False)
    idx = 0
    ' Several tables are presented as a two-row grid of (index, alias), and the user's selection
    ' comes back as the set of chosen indexes. With a single table, the selection is fixed to that
    ' table's index, so the loops below see the same shape in both cases.
    If LBound(asTables) <> UBound(asTables) Then
        ReDim uFields(1, UBound(asTables))
        For i = LBound(asTables) To UBound(asTables)
            asTables(i) = Trim(asTables(i))
            uFields(0, i) = i
            uFields(1, i) = StripOutAlias(asTables(i))
        Next
        uFields = UserSelectMultiple(ArrayToIBrowsable(uFields, New Object() {"id", "Name"}), True, enumSelectMode.eGrid, GLOB.AXLentAdmin.GetLabel("CHOOSE_TABLES", Nothing), Nothing, Nothing, mdiMain, 0, "", New Object() {4000, 4000}, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        Application.DoEvents()
        ' A non-array result means the user picked nothing or closed the chooser, and this is
        ' raised as the USER_CANCELLED error. No partial listing is returned in that case.
        If Not IsArray(uFields) Then
            GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
        End If
    Else
        asTables(LBound(asTables)) = Trim(asTables(LBound(asTables)))
        uFields = New Object() {LBound(asTables)}
    End If
    
    If SQLPlannerObject IsNot Nothing Then
        'If We Have an SQLPlanner Object Use It
        If IsArray(asTables) Then
            For i = LBound(asTables) To UBound(asTables)
                ' Only the user-chosen table expressions are collected. The planner path passes
                ' the raw expressions, so any alias text stays attached to them.
                If IsIn(uFields, i) Then
                    SpecCriteria = AddToArray(SpecCriteria, asTables(i))
                End If
            Next
            Result = GetRESTAPIFields(SQLPlannerObject, SpecCriteria)
            GetFieldsII = Result
        End If
    Else
        If IsArray(asTables) Then
            For i = LBound(asTables) To UBound(asTables)
                If IsIn(uFields, i) Then
                    ' The real table name is used as the schema restriction, while the alias
                    ' becomes BASETABLENAME and the qualifier in FQD_COLUMN_SOURCE. For example,
                    ' "Orders o" is looked up as Orders, and its columns are reported as [o].[Col]
                    ' under SQLStandardID 0.
                    bIsWhere = DoesContainWhereClause(asTables(i))
                    strComment = StripOutTable(asTables(i))
                    strTableName = StripOutAlias(asTables(i))
                    ' The restriction array follows the ADO columns-rowset order of catalog,
                    ' schema, table name and column name, so only the table name constrains the
                    ' listing.
                    j = New Object() {Nothing, Nothing, strComment, Nothing}
                    ' Some providers reject a columns-schema request. Both an error and an empty
                    ' rowset count as failure and send this table to the zero-row query fallback
                    ' below.
                    On Error Resume Next
                    rs = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaColumns, j, Missing.Value)
                    bIsError = (Err.Number <> 0)
                    On Error GoTo 0
                    ' A rowset that is both at BOF and at EOF has no rows, which means the table
                    ' name matched nothing in the schema.
                    If Not bIsError Then bIsError = rs.EOF And rs.BOF
                    If Not bIsError Then
                        While Not rs.EOF
                            idx = idx + 1
                            Result.AddNew()
                            Result.Fields("id").Value = idx
                            Result.Fields("COLUMN_NAME").Value = MapNull(rs.Fields("COLUMN_NAME").Value, "")
                            Result.Fields("adType").Value = MapNull(rs.Fields("DATA_TYPE").Value, 0)
                            ' Catalog and schema columns may be missing from some providers'
                            ' rowsets. Resume-next leaves those nullable fields unset rather than
                            ' aborting the whole listing.
                            On Error Resume Next
                            Result.Fields("BASECATALOGNAME").Value = MapNull(rs.Fields("TABLE_CATALOG").Value, "")
                            Result.Fields("BASESCHEMANAME").Value = MapNull(rs.Fields("TABLE_SCHEMA").Value, "")
                            Result.Fields("BASETABLENAME").Value = strTableName
                            Result.Fields("BASECOLUMNNAME").Value = MapNull(rs.Fields("COLUMN_NAME").Value, "")
                            On Error GoTo 0
                            strFieldSource = SQLWrap(Result.Fields("BaseTableName").Value, SQLStandardID) & "." & SQLWrap(Result.Fields("COLUMN_NAME").Value, SQLStandardID)
                            ' Removing "[]" handles an empty table qualifier. For example,
                            ' "[].[Col]" becomes ".[Col]", and the loop below strips the leading
                            ' dots, leaving "[Col]".
                            strFieldSource = Replace(strFieldSource, "[]", "")
                            While Left(strFieldSource, 1) = "." And Len(strFieldSource) > 0
                                strFieldSource = Mid(strFieldSource, 2)
                            End While
                            Result.Fields("FQD_COLUMN_SOURCE").Value = strFieldSource
                            Result.Update()
                            rs.MoveNext()
                        End While
                    Else
                        ' Appending "1 = 0" returns the column structure without any rows. "AND"
                        ' is used instead of "WHERE" when the expression already has a WHERE
                        ' clause, so the result stays valid SQL.
                        res = "SELECT * FROM " & asTables(i) & " " & IIf(bIsWhere, "AND", "WHERE") & " 1 = 0"
                        rs = OpenWithMaximumFacilities(res, Connection, 1)
                        For Each objField In rs.Fields
                            idx = idx + 1
                            Result.AddNew()
                            Result.Fields("id").Value = idx
                            Result.Fields("COLUMN_NAME").Value = objField.Name
                            Result.Fields("adType").Value = objField.Type
                            On Error Resume Next
                            ' BASE* are dynamic field properties that not every provider exposes.
                            ' A lookup that fails is skipped and leaves the field empty.
                            Result.Fields("BASECATALOGNAME").Value = MapNull(objField.Properties("BASECATALOGNAME"), "")
                            Result.Fields("BASESCHEMANAME").Value = MapNull(objField.Properties("BASESCHEMANAME"), "")
                            Result.Fields("BASETABLENAME").Value = strTableName
                            Result.Fields("BASECOLUMNNAME").Value = MapNull(objField.Properties("BASECOLUMNNAME"), "")
                            On Error GoTo 0
                            strFieldSource = SQLWrap(Result.Fields("BaseTableName").Value, SQLStandardID) & "." & SQLWrap(objField.Name, SQLStandardID)
                            strFieldSource = Replace(strFieldSource, "[]", "")
                            While Left(strFieldSource, 1) = "." And Len(strFieldSource) > 0
                                strFieldSource = Mid(strFieldSource, 2)
                            End While
                            Result.Fields("FQD_COLUMN_SOURCE").Value = strFieldSource
                            Result.Update()
                        Next
                    End If
                    If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
                        rs.Close()
                        rs = Nothing
                    End If
                End If
            Next
        End If
        GetFieldsII = Result
    End If

End Function

''' <summary>
''' Returns column information for a container in one of two shapes. Without a direct query, the
''' provider's columns schema rowset is returned as is, with its own column names such as DATA_TYPE.
''' With a direct query, a zero-row statement is run and the result is reshaped by
''' GetContainerDescription into the id/COLUMN_NAME/adType layout.
''' </summary>
Function GetFields(ByRef Connection As ADODB.Connection, ContainerName As String, ContainerType As CXLentContainer.eContainerTypes, SQLStandardID As Integer, Optional ByVal GetByDirectQuery As Boolean = False, Optional SQLPlannerObject As CSQLPlanner = Nothing, Optional AppendSELECTIfRequired As Object = True) As ADODB.Recordset
'----
'DESC: Returns a Recordset listing the Field Names and Types for a given recordset
'----

Dim Result As ADODB.Recordset, SpecCrit As Object, strComment As String

    If Not GetByDirectQuery Then
        SpecCrit = New Object() {Nothing, Nothing, ContainerName, Nothing}
        Result = Connection.OpenSchema(ADODB.SchemaEnum.adSchemaColumns, SpecCrit, Missing.Value)
    Else
        Result = New ADODB.Recordset
        ' Stored procedures and SQL queries are executed with their text exactly as supplied, so
        ' they are not wrapped in a zero-row clause.
        If ContainerType = CXLentContainer.eContainerTypes.eStoredProc Or ContainerType = CXLentContainer.eContainerTypes.eSQLQuery Then
            strComment = ContainerName
        Else
            Dim bIsWhere As Boolean
            bIsWhere = DoesContainWhereClause(ContainerName)
            ' When AppendSELECTIfRequired is False, ContainerName is treated as a complete
            ' statement. For example, "Orders WHERE Total > 0" becomes "SELECT * FROM Orders WHERE
            ' Total > 0 AND 1 = 0" when the SELECT is prepended, and "Orders WHERE Total > 0 AND 1
            ' = 0" when it is not.
            If CBool(AppendSELECTIfRequired) Then
                strComment = "SELECT * FROM " & ContainerName & " "
            Else
                strComment = ContainerName & " "
            End If
            strComment = strComment & IIf(bIsWhere, "AND", "WHERE") & " 1 = 0"
        End If
        If SQLPlannerObject Is Nothing Then
            ' A MaxRecords value of 0 means ADO applies no row limit. The "1 = 0" condition
            ' already ensures that no rows come back.
            Result = OpenWithMaximumFacilities(strComment, Connection, 0)
        Else
            SQLPlannerObject.SQL = strComment
            Result = SQLPlannerObject.Exec()
        End If
        Result = GetContainerDescription(Result, SQLStandardID, ContainerType, ContainerName)
    End If
    GetFields = Result

End Function

''' <summary>
''' Turns the fields of an open recordset into the standard column-listing layout, one row per
''' field, in field order. A negative container type is rejected up front because it cannot choose a
''' qualifying rule.
''' </summary>
Function GetContainerDescription(ByRef Data As ADODB.Recordset, SQLStandardID As Integer, ContainerType As CXLentContainer.eContainerTypes, Optional ContainerName As String = "") As ADODB.Recordset
    If ContainerType < 0 Then
        Err.Raise(vbObjectError, "", "Program Logic Error: Invalid Container Type supplied to Schema Enquiry")
    End If
    Dim Result As ADODB.Recordset, objField As ADODB.Field, strFieldSource As String, idx As Integer
    
    Result = New ADODB.Recordset
    With Result.Fields
        .Append("id", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("COLUMN_NAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("adType", ADODB.DataTypeEnum.adInteger, , ADODB.FieldAttributeEnum.adFldUnspecified)
        .Append("BASECATALOGNAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASESCHEMANAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASETABLENAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("BASECOLUMNNAME", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
        .Append("FQD_COLUMN_SOURCE", ADODB.DataTypeEnum.adVarChar, 100, ADODB.FieldAttributeEnum.adFldIsNullable)
    End With
    
    Result.Open(, , -1, -1)
    idx = 0
    For Each objField In Data.Fields
        idx = idx + 1
        Result.AddNew()
        Result.Fields("id").Value = idx
        Result.Fields("COLUMN_NAME").Value = objField.Name
        Result.Fields("adType").Value = objField.Type
        ' Providers that do not expose these dynamic field properties raise an error on lookup.
        ' Resume-next leaves those columns empty instead of stopping the listing.
        On Error Resume Next
        Result.Fields("BASECATALOGNAME").Value = MapNull(objField.Properties("BASECATALOGNAME"), "")
        Result.Fields("BASESCHEMANAME").Value = MapNull(objField.Properties("BASESCHEMANAME"), "")
        Result.Fields("BASETABLENAME").Value = MapNull(objField.Properties("BASETABLENAME"), "")
        Result.Fields("BASECOLUMNNAME").Value = MapNull(objField.Properties("BASECOLUMNNAME"), "")
        On Error GoTo 0
        ' Tables and views are qualified by the container name exactly as given, with no quoting.
        ' Joins and ER models instead use each field's own base table from the provider. For
        ' example, the field Total from table Orders becomes [Orders].[Total] under SQLStandardID
        ' 0.
        Select Case ContainerType
            Case CXLentContainer.eContainerTypes.eTable
                strFieldSource = ContainerName & "." & SQLWrap(objField.Name, SQLStandardID)
            Case CXLentContainer.eContainerTypes.eView
                strFieldSource = ContainerName & "." & SQLWrap(objField.Name, SQLStandardID)
            Case CXLentContainer.eContainerTypes.eJoin
                strFieldSource = SQLWrap(Result.Fields("BaseTableName").Value, SQLStandardID) & "." & SQLWrap(objField.Name, SQLStandardID)
            Case CXLentContainer.eContainerTypes.eERModel
                strFieldSource = SQLWrap(Result.Fields("BaseTableName").Value, SQLStandardID) & "." & SQLWrap(objField.Name, SQLStandardID)
        End Select
        
        ' Clears an empty "[]" qualifier and the leading dots it leaves behind, so a field with no
        ' base table gets just its wrapped name.
        strFieldSource = Replace(strFieldSource, "[]", "")
        While Left(strFieldSource, 1) = "." And Len(strFieldSource) > 0
            strFieldSource = Mid(strFieldSource, 2)
        End While
        Result.Fields("FQD_COLUMN_SOURCE").Value = strFieldSource
        Result.Update()
    Next
    GetContainerDescription = Result
    Result = Nothing

End Function


Sub DebugProperties(ByRef O As Object)

    Dim objField As ADODB.Property

    For Each objField In O.Properties
    Next
End Sub

''' <summary>
''' Null values pass through untouched, so a database null stays null instead of becoming "[]".
''' </summary>
Private Function WrapIfNotNull(ByVal value As Object, Optional ByVal LeftWrap As String = "[", Optional ByVal RightWrap As String = "]") As Object
    
    If IsDBNull(value) Then
        WrapIfNotNull = value
    Else
        WrapIfNotNull = LeftWrap & value & RightWrap
    End If

End Function

Function Wrap(ByVal value As Object, Optional ByVal LeftWrap As String = "[", Optional ByVal RightWrap As String = "]") As String
    
    ' Wraps supplied expression in left and right wrap characters
    Wrap = LeftWrap & value & RightWrap
    
End Function

''' <summary>
''' Chooses the quote characters for an identifier by SQL dialect ID. IDs 0 and 6 use square
''' brackets, and IDs 2, 4, 5 and 7 use double quotes. ID 1 uses double quotes only when
''' gblnUSeInvertedCommas is set. IDs 3, 8 and any unlisted ID add nothing. For example,
''' SQLWrap("Total", 2) gives "Total" enclosed in double quotes.
''' </summary>
Function SQLWrap(ByVal value As Object, SQLStandardID As Integer) As String

Dim strLeftWrap As String, strRightWrap As String
    
    '[2002-11-26] Use SQLStandardID
    strLeftWrap = ""
    strRightWrap = ""
    If SQLStandardID = 0 Then
        strLeftWrap = "["
        strRightWrap = "]"
    ElseIf SQLStandardID = 1 Then
        'SQL92, All Standards
        If gblnUSeInvertedCommas Then
            strLeftWrap = """"
            strRightWrap = """"
        Else
            strLeftWrap = ""
            strRightWrap = ""
        End If
    ElseIf SQLStandardID = 2 Then
        'PostgreSQL
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 3 Then
        'Plain SQL
        strLeftWrap = ""
        strRightWrap = ""
    ElseIf SQLStandardID = 4 Then
        'Oracle
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 5 Then
        'PostgreSQL
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 6 Then
        'MS Access
        strLeftWrap = "["
        strRightWrap = "]"
    ElseIf SQLStandardID = 7 Then
        'MySQL
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 8 Then
        'No wrap String
        strLeftWrap = ""
        strRightWrap = ""
    End If
    SQLWrap = Wrap(value, strLeftWrap, strRightWrap)
End Function

''' <summary>
''' Returns one side of the same dialect quoting that SQLWrap uses, either left or right as chosen
''' by the flag. For an ID not listed here, both strings stay unassigned, so the result is Nothing,
''' which VB string comparison treats as empty.
''' </summary>
Public Function SQLWrapper(ByVal SQLStandardID As Integer, Optional RighHandWrapper As Boolean = False) As String

Dim strLeftWrap As String, strRightWrap As String
    
    If SQLStandardID = 0 Then
        strLeftWrap = "["
        strRightWrap = "]"
    ElseIf SQLStandardID = 1 Then
        'SQL92, All Standards
        If gblnUSeInvertedCommas Then
            strLeftWrap = """"
            strRightWrap = """"
        Else
            strLeftWrap = ""
            strRightWrap = ""
        End If
    ElseIf SQLStandardID = 2 Then
        'PostgreSQL
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 3 Then
        'Plain SQL
        strLeftWrap = ""
        strRightWrap = ""
    ElseIf SQLStandardID = 4 Then
        'Oracle
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 5 Then
        'PostgreSQL
        strLeftWrap = """"
        strRightWrap = """"
    ElseIf SQLStandardID = 6 Then
        'MS Access
        strLeftWrap = "["
        strRightWrap = "]"
    ElseIf SQLStandardID = 7 Then
        'MySQL
        strLeftWrap = """"
        strRightWrap = """"
    End If
    
    SQLWrapper = IIf(RighHandWrapper, strRightWrap, strLeftWrap)
    
End Function

''' <summary>
''' InStr returns a position, or 0 when the character is absent. A bitwise Or of the two positions
''' is therefore nonzero whenever either character is present. For example, "a:b" gives 2 Or 0 = 2,
''' so the name is rejected.
''' </summary>
Function IsValidCatalogName(value As String) As Boolean
'----
'Check that the Proposed name does not contain reserved characters
'----
    If (InStr(value, ":") Or InStr(value, "\")) Then
        IsValidCatalogName = False
    Else
        IsValidCatalogName = True
    End If
End Function

''' <summary>
''' Tries a keyset cursor with the requested row limit first. If the open fails with the specific
''' error code tested below, it retries on a fresh recordset using the provider's default cursor and
''' lock. That retry does not set MaxRecords. Any other error is pushed onto the error stack and
''' re-raised.
''' </summary>
Private Function OpenWithMaximumFacilities(ByRef SQL As String, ByRef Conn As ADODB.Connection, Optional MaxRecords As Integer = 0) As ADODB.Recordset
'====
'DESC: Open a Recordset Object with maximum Facilities, starting at maximum Facilities
'      and retrying with less facilities, if any of the preconditions fail.
'====

Dim rs As ADODB.Recordset, cpUse As ADODB.CursorTypeEnum
    
    rs = New ADODB.Recordset
    
    On Error Resume Next
        cpUse = ADODB.CursorTypeEnum.adOpenKeyset
        rs.MaxRecords = MaxRecords
        rs.Open(SQL, Conn, cpUse, ADODB.LockTypeEnum.adLockUnspecified)
    If Err.Number Then
        If Err.Number = &H80040E21 Then
            On Error GoTo 0
            rs = New ADODB.Recordset
            rs.Open(SQL, Conn)
        Else
            ' The error details are captured before "On Error GoTo 0" clears the Err object, and
            ' PopError then raises the saved error and clears it.
            Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
            On Error GoTo 0
            PopError(CError.RaiseActions.eRaiseAndClear)
        End If
    End If

    OpenWithMaximumFacilities = rs
End Function
''' <summary>
''' The parameter is ByVal, so uppercasing it does not change the caller's text. WHERE counts only
''' when it has a space or a new line on each side. For example, "Orders WHERE x = 1" is True, while
''' a name containing "WHERE" inside it, with no separators, is False.
''' </summary>
Public Function DoesContainWhereClause(SQLText As String) As Boolean
'----
'DESC: Return True if the Expression contains a WHERE clause
'NB getcontainerdefinition
'----

    SQLText = UCase(SQLText)
    DoesContainWhereClause = (InStr(SQLText, " WHERE ") > 0) Or (InStr(SQLText, vbNewLine & "WHERE ") > 0) Or (InStr(SQLText, " WHERE" & vbNewLine) > 0) Or (InStr(SQLText, vbNewLine & "WHERE" & vbNewLine) > 0)
    
End Function

Function GetEscapeSequence()
   
End Function


''' <summary>
''' Reduces FROM-clause text to a list of table expressions, each still carrying any schema prefix
''' and alias. For example, "A a JOIN B b ON a.x = b.x JOIN C c ON b.y = c.y WHERE a.z &gt; 0"
''' becomes "A a,B b,C c", which is split into three items.
''' </summary>
Function StripTablesFromSource(ByVal ContainerSource As String, Aliases As Boolean) As Object
'----
'Returns the Sources without where Clause
'NB: Should delete Longest First, then Shortest, then Others
'----
Dim strSources As String, Index As Integer, intResI As Integer, booWasAdded As Boolean

    strSources = ContainerSource
    strSources = Replace(strSources, vbNewLine, " ")
    ' Collapsing repeated spaces lets the " where ", " JOIN " and " ON " searches below match with
    ' a single space on each side.
    While InStr(strSources, "  ") > 0
        strSources = Replace(strSources, "  ", " ")
    End While
    strSources = Replace(strSources, vbNewLine, "  ")
    ' Index is the character count before " where ". The text is cut only when that count is
    ' positive, so a WHERE at the very start is left in place.
    Index = InStr(1, strSources, " where ", CompareMethod.Text) - 1
    If Index > 0 Then strSources = Left(strSources, Index)
    strSources = Replace(strSources, "(", "")
    strSources = Replace(strSources, ")", "")
    ' The longer join forms are replaced before the bare " JOIN ". If " JOIN " were replaced
    ' first, words such as LEFT or CROSS would stay attached to the preceding table.
    strSources = Replace(strSources, " INNER JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " LEFT JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " LEFT OUTER JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " FULL OUTER JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " RIGHT OUTER JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " RIGHT JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " CROSS JOIN ", ",", , , CompareMethod.Text)
    strSources = Replace(strSources, " JOIN ", ",", , , CompareMethod.Text)
    ' Each ON condition is cut from " ON " up to the next comma, which starts the next table, or
    ' up to the end of the text. For example, "A a,B b ON a.x = b.x,C c" becomes "A a,B b,C c".
    ' The search restarts from the beginning after every cut.
    Index = InStr(1, strSources, " ON ", CompareMethod.Text) - 1
    While Index > 0
        intResI = InStr(Index, strSources, ",", CompareMethod.Text)
        If Not (intResI > 0) Then intResI = Len(strSources) + 1
        strSources = Left(strSources, Index) & Mid(strSources, intResI)
        Index = InStr(1, strSources, " ON ", CompareMethod.Text) - 1
    End While
    booWasAdded = False
    strSources = RTrim(strSources)
    ' Drops one trailing comma so that Split does not produce an empty last item.
    strSources = CStr(IIf(Right(strSources, 1) = ",", Left(strSources, Len(strSources) - 1), strSources))
    StripTablesFromSource = Split(strSources, ",")
End Function


''' <summary>
''' The delimiter is chosen from the first kind of quoting found: square brackets, then double
''' quotes, otherwise a space. For example, "Orders o" and "Orders AS o" both give "o",
''' "[dbo].[Orders] AS o" gives "o", and "[Orders]" with no alias gives "Orders".
''' </summary>
Private Function StripOutAlias(TableExpression As String) As Object
'----
'DESC: Given a TableExpression eg [Fred] AS Jackson, it will return
'      Jackson
'INP: UI:    Table Expression
'RET: String:     Alias
'----
    Dim intRes_S As Integer, intRes_E As Integer, strIndS As String, strIndE As String
    
    If InStr(TableExpression, "[") > 0 Then
        strIndS = "["
        strIndE = "]"
    ElseIf InStr(TableExpression, Chr(34)) > 0 Then
        strIndS = Chr(34)
        strIndE = strIndS
    Else
        'Ends with a space - by definition
        strIndS = ""
        strIndE = " "
    End If


    TableExpression = Trim(TableExpression)
    If strIndS > "" Then
        intRes_S = InStr(TableExpression, strIndS)
    Else
        intRes_S = 1
    End If
    intRes_E = InStr(intRes_S + 1, TableExpression, strIndE)
    ' A quoted name followed by "." is a schema: "[dbo].[Fred] AS Jackson" is read as "[Fred] AS
    ' Jackson".
    While strIndS > "" And intRes_E > 0 And Mid(TableExpression, intRes_E + 1, 1) = "."
        TableExpression = Mid(TableExpression, intRes_E + 2)
        intRes_S = InStr(TableExpression, strIndS)
        intRes_E = InStr(intRes_S + 1, TableExpression, strIndE)
    End While
    ' A closing delimiter at the very end means there is no alias, so the whole expression is kept
    ' and only its quotes are removed.
    If intRes_S > 0 And intRes_E > 0 And intRes_E <> Len(TableExpression) Then
        TableExpression = Mid(TableExpression, intRes_E)
        TableExpression = Replace(TableExpression, " AS ", " ", , , vbTextCompare)
    End If
    TableExpression = Replace(TableExpression, strIndS, "")
    TableExpression = Replace(TableExpression, strIndE, "")
    TableExpression = Trim(TableExpression)
    StripOutAlias = TableExpression

End Function

''' <summary>
''' Uses the same delimiter choice as StripOutAlias, but returns the table name instead. For
''' example, "[dbo].[Orders] AS o" gives "Orders", and "Orders o" gives "Orders". Unlike
''' StripOutAlias, the schema loop moves the start and end positions forward rather than cutting the
''' string.
''' </summary>
Private Function StripOutTable(TableExpression As String) As Object
'----
'DESC: Given a TableExpression eg [Fred] AS Jackson, it will return, in this case
'      Fred
'INP: UI:    Table Expression
'RET: String:     Tablename
'----
    Dim intRes_S As Integer, intRes_E As Integer, strIndS As String, strIndE As String
    
    If InStr(TableExpression, "[") > 0 Then
        strIndS = "["
        strIndE = "]"
    ElseIf InStr(TableExpression, Chr(34)) > 0 Then
        strIndS = Chr(34)
        strIndE = strIndS
    Else
        'Ends with a space - by definition
        strIndS = ""
        strIndE = " "
    End If

    TableExpression = Trim(TableExpression)
    If strIndS > "" Then
        intRes_S = InStr(TableExpression, strIndS)
    Else
        intRes_S = 1
    End If
    intRes_E = InStr(intRes_S + 1, TableExpression, strIndE)
    ' Each quoted part followed by "." is a schema prefix. The positions move to the next quoted
    ' part: in "[dbo].[Orders]", the start moves from 1 to 7 and the end from 5 to 14.
    While strIndS > "" And intRes_E > 0 And Mid(TableExpression, intRes_E + 1, 1) = "."
        intRes_S = intRes_E + 2
        intRes_E = InStr(intRes_S + 1, TableExpression, strIndE)
    End While
    If intRes_S > 0 And intRes_E > 0 Then
        TableExpression = Mid(TableExpression, intRes_S, intRes_E - intRes_S + 1)
    End If
    TableExpression = Replace(TableExpression, strIndS, "")
    TableExpression = Replace(TableExpression, strIndE, "")
    TableExpression = Trim(TableExpression)
    StripOutTable = TableExpression

End Function


''' <summary>
''' Compares the name against every table in the ADOX catalog of the connection using the "="
''' operator, and stops at the first match.
''' </summary>
Function DoesTableExist(ByRef TableName As String, ByRef Conn As ADODB.Connection) As Boolean
'====
'Returns True If the Table Already Exists
'====

Dim Cat As ADOX.Catalog
Dim tblChk As ADOX.Table

    Cat = New ADOX.Catalog
    
    DoesTableExist = False
    With Cat
        .ActiveConnection = Conn
        For Each tblChk In .Tables
            If tblChk.Name = TableName Then
                DoesTableExist = True
                Exit For
            End If
        Next
    End With
    
End Function
''' <summary>
''' Maps exact driver-name strings to small IDs. Two different names share ID 3, and any name not
''' listed, including one that differs only in case or spacing, gives 0.
''' </summary>
Public Function GetProblematicDriverIDFromName(Name As String) As Integer
    If Name = "Sage Line 50 v14" Then
        GetProblematicDriverIDFromName = 2
    ElseIf Name = "Sage Line 50 v13" Then
        GetProblematicDriverIDFromName = 1
    ElseIf Name = "Sage Line 50 v15" Then
        GetProblematicDriverIDFromName = 3
    ElseIf Name = "Sage 50 v15" Then
        GetProblematicDriverIDFromName = 3
    ElseIf Name = "Sage REST SQL Engine" Then
        GetProblematicDriverIDFromName = 4
    Else
        GetProblematicDriverIDFromName = 0
    End If
    
End Function

''' <summary>
''' Gives the bare table names in a FROM text, with schema prefixes, aliases and join conditions
''' removed. For example, "[dbo].[Orders] o INNER JOIN Customers c ON o.k = c.k" gives "Orders" and
''' "Customers".
''' </summary>
Function GetTableListFromSourceFrom(SourceFrom As String) As Object
Dim arr As Object, L As Integer
    
    arr = StripTablesFromSource(SourceFrom, False)
    For L = LBound(arr) To UBound(arr)
        arr(L) = StripOutTable(arr(L))
    Next
    GetTableListFromSourceFrom = arr
    
End Function

End Module
