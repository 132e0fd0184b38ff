' Reads database schema information through ADO and reshapes it into small in-memory recordsets
' that callers use to list containers (tables, views, OLAP objects) and their columns. Container
' lists come either from a provider schema rowset copied row by row with an added sequential id,
' or from a comma-separated string or resource split into rows shaped like the provider's tables
' rowset. Column lists share one layout (id, COLUMN_NAME, adType, base names, FQD_COLUMN_SOURCE)
' and are filled from a columns schema rowset or, when that fails or is bypassed, from the
' metadata of a zero-row SELECT opened by OpenWithMaximumFacilities. A FROM clause is cut into
' table expressions by StripTablesFromSource, and StripOutTable and StripOutAlias then take the
' bare table name or the alias from each. SQLWrap and SQLWrapper pick identifier quote characters
' from a numeric SQL standard id, which the column builders use to form qualified column names.
Imports ADODB
Imports PLLIB
Imports System.Windows.Forms
Module modShema

   Public Const ANSI_92_HOLDER = "ANSI92"
   ''' <summary>
   ''' Templates in ODBC escape syntax for date, time and timestamp literals; the letter groups mark
   ''' where each date or time part is written.
   ''' </summary>
   Public Const SQL_92_DATE_ESCAPE_SEQ As String = "{d 'YYYY-MM-DD'}"
   Public Const SQL_92_TIME_ESCAPE_SEQ As String = "{t 'hh:mm:ss'}"
   Public Const SQL_92_DATETIME_ESCAPE_SEQ As String = "{ts 'YYYY-MM-DD hh:mm:ss'}"
   ''' <summary>
   ''' Returns a disconnected copy of a schema rowset with an extra leading "id" column numbered 1,
   ''' 2, 3... in the order the filtered rows are read, so the result stays usable after the source
   ''' rowset is closed below. Constraints are passed to the provider only for the four OLAP schema
   ''' types; every other SchemaType lists tables with no restriction.
   ''' </summary>
   Public Function GetDataContainer(ByRef Connection As Connection, Optional ByVal eTType As eContainerTypes = -1, Optional SchemaType As CXLentSchema.eSchemaType = -1, Optional Constraints As Object = Nothing) As Recordset
      Dim Result As Recordset
      ' Get the Containers forming a base for a join
      Dim Data As ADODB.Recordset
      Dim CopyRS As ADODB.Recordset
      Dim FieldStruct As ADODB.Field
      Dim RECORDS As Integer
      ' The four OLAP types each map to their own ADO schema rowset; any other value, including
      ' the default -1, falls through to the tables rowset.
      If IsIn(New Object() {CXLentSchema.eSchemaType.eCatalogs, CXLentSchema.eSchemaType.eCubes, CXLentSchema.eSchemaType.eDimensions, CXLentSchema.eSchemaType.eMeasures}, SchemaType) Then

         Select Case SchemaType
            Case CXLentSchema.eSchemaType.eCatalogs
               Data = Connection.OpenSchema(SchemaEnum.adSchemaCatalogs, Constraints)
            Case CXLentSchema.eSchemaType.eCubes
               Data = Connection.OpenSchema(SchemaEnum.adSchemaCubes, Constraints)
            Case CXLentSchema.eSchemaType.eDimensions
               Data = Connection.OpenSchema(SchemaEnum.adSchemaDimensions, Constraints)
            Case CXLentSchema.eSchemaType.eMeasures
               Data = Connection.OpenSchema(SchemaEnum.adSchemaMeasures, Constraints)
         End Select
      Else

         Data = Connection.OpenSchema(SchemaEnum.adSchemaTables)
      End If
      ' With no container type given and a non-OLAP schema, both tables and views are kept, so
      ' other TABLE_TYPE values such as system tables are dropped; an explicit eTable or eView
      ' narrows to one type.
      If eTType = -1 And Not IsIn(New Object() {CXLentSchema.eSchemaType.eCatalogs, CXLentSchema.eSchemaType.eCubes, CXLentSchema.eSchemaType.eDimensions, CXLentSchema.eSchemaType.eMeasures}, SchemaType) Then
         Data.Filter = "TABLE_TYPE = 'TABLE' OR TABLE_TYPE = 'VIEW'"
      ElseIf eTType = eContainerTypes.eTable Then
         Data.Filter = "TABLE_TYPE = 'TABLE'"
      ElseIf eTType = eContainerTypes.eView Then
         Data.Filter = "TABLE_TYPE = 'VIEW'"
      End If
      ' The copy gets the same field names, types, sizes and attributes as the source, behind the
      ' added id column, so values can be copied across by name.
      CopyRS = New Recordset
      CopyRS.Fields.Append("id", DataTypeEnum.adInteger, , FieldAttributeEnum.adFldIsNullable)
      For Each FieldStruct In Data.Fields
         CopyRS.Fields.Append(FieldStruct.Name, FieldStruct.Type, FieldStruct.DefinedSize, FieldStruct.Attributes)
      Next
      ' Opening with no source and no connection makes an in-memory recordset that rows can be
      ' added to directly.
      CopyRS.Open(, , CursorTypeEnum.adOpenKeyset)
      RECORDS = 0
      ' Because Filter is set, EOF and MoveNext walk only the rows that passed it; with three
      ' matching tables the ids come out as 1, 2 and 3.
      Do While Not Data.EOF
         RECORDS = RECORDS + 1
         CopyRS.AddNew()
         CopyRS.Fields("id").Value = RECORDS
         For Each FieldStruct In Data.Fields
            CopyRS.Fields(FieldStruct.Name).Value = FieldStruct.Value
         Next FieldStruct
         CopyRS.Update()
         Data.MoveNext()
      Loop
      Result = CopyRS
      Data.Close()
      Data = Nothing
      Return Result
   End Function
   ''' <summary>
   ''' These return a fixed table list built from a comma-separated string resource instead of
   ''' querying a connection; the integer is the numeric part of the resource key.
   ''' </summary>
   Public Function GetSage50v13Tables() As Recordset
      Return GetDummyTableListFromResourceString(50013)
   End Function
   Public Function GetSage50v14Tables() As Recordset
      Return GetDummyTableListFromResourceString(50014)
   End Function
   Public Function GetSage50v15Tables() As Recordset
      Return GetDummyTableListFromResourceString(50014)
   End Function
   Public Function GetSage50v20Tables() As Recordset
      Return GetDummyTableListFromResourceString(50014)
   End Function
   ''' <summary>
   ''' SQLPlanner is late bound; its table names are joined with a comma separator through
   ''' Array1DToString and then split again into rows by GetDummyTableListFromString.
   ''' </summary>
   Public Function GetRESTAPITables(ByRef SQLPlanner) As Recordset
      Dim Arr() As String
      Dim TableNames As String

      Arr = SQLPlanner.GetTableNames("")
      TableNames = CStr(Array1DToString(Arr, ",", False, False))

      Return GetDummyTableListFromString(TableNames)
   End Function
   ''' <summary>
   ''' Builds a recordset laid out like the provider tables rowset, with one row per comma-separated
   ''' name; only id, TABLE_NAME and TABLE_TYPE are set, and every other column stays Null. Names
   ''' are not trimmed, so "A, B" gives rows "A" and " B" with ids 1 and 2.
   ''' </summary>
   Public Function GetDummyTableListFromString(TableList As String) As Recordset
      Dim Result As Recordset
      Dim ListText As String
      Dim CSV As Object
      Dim Records As Recordset
      Dim Loop1 As Integer
      ListText = TableList

      ' Split the string into an array
      CSV = Split(ListText, ",")


      Records = New Recordset
      With Records
         .Fields.Append("id", DataTypeEnum.adInteger, , FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_CATALOG", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_SCHEMA", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_NAME", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_TYPE", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_GUID", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("Description", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_PROPID", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("DATE_CREATED", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("DATE_MODIFIED", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Open(, , CursorTypeEnum.adOpenKeyset)
         Dim lngCounter As Integer

         lngCounter = 0
         For Loop1 = LBound(CSV) To UBound(CSV)
            lngCounter = lngCounter + 1
            Records.AddNew()
            Records.Fields("id").Value = lngCounter
            Records.Fields("TABLE_NAME").Value = CSV(Loop1)
            ' Every entry is marked as a table, so the eTable and default filters used elsewhere
            ' keep it.
            Records.Fields("TABLE_TYPE").Value = "TABLE"
            Records.Update()
         Next Loop1
      End With
      Result = Records
      Records = Nothing
      Return Result
   End Function

   ''' <summary>
   ''' Same row layout and numbering as GetDummyTableListFromString, but the list text comes from
   ''' the project resource whose key is "str" followed by the id, for example "str50013".
   ''' </summary>
   Public Function GetDummyTableListFromResourceString(StringResourceID As Integer) As Recordset
      Dim Result As Recordset
      Dim ResourceText As String
      Dim CSV As Object
      Dim Records As Recordset
      Dim Loop1 As Integer
      ResourceText = My.Resources.ResourceManager.GetString("str" & StringResourceID)


      ' Split the string into an array
      CSV = Split(ResourceText, ",")


      Records = New Recordset
      With Records
         .Fields.Append("id", DataTypeEnum.adInteger, , FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_CATALOG", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_SCHEMA", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_NAME", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_TYPE", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_GUID", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("Description", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("TABLE_PROPID", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("DATE_CREATED", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Fields.Append("DATE_MODIFIED", DataTypeEnum.adVarChar, 255, FieldAttributeEnum.adFldIsNullable)
         .Open(, , CursorTypeEnum.adOpenKeyset)
         Dim lngCounter As Integer

         lngCounter = 0
         For Loop1 = LBound(CSV) To UBound(CSV)
            lngCounter = lngCounter + 1
            Records.AddNew()
            Records.Fields("id").Value = lngCounter
            Records.Fields("TABLE_NAME").Value = CSV(Loop1)
            Records.Fields("TABLE_TYPE").Value = "TABLE"
            Records.Update()
         Next Loop1
      End With
      Result = Records
      Records = Nothing
      Return Result
   End Function

   ''' <summary>
   ''' Builds the column list for one or more tables named in a FROM source. When the source holds
   ''' more than one table the user picks which ones to use, and ids keep counting across all chosen
   ''' tables so they stay unique in the result. BASETABLENAME holds the alias, not the real table
   ''' name, so FQD_COLUMN_SOURCE refers to columns the way the source query names them.
   ''' </summary>
   Public Function GetFieldsII(ByRef Connection As Connection, ByVal ContainerName As String, ContainerType As eContainerTypes, ByVal SQLStandardID As Long, Optional GetByDirectQuery As Boolean = False) As Recordset
      Dim Criteria As Object
      Dim FromTables As Object
      Dim HasWhereClause As Boolean
      Dim SRs As Recordset
      Dim SelectMultipleResult As Object
      Dim SourceTable As String
      Dim dbAlias As String
      Dim LoopIndex As Integer
      Dim Loop2 As Integer
      Dim SQLSelect As String


      Dim ContainerFields As Recordset
      Dim Loop1 As Integer
      Dim Field As ADODB.Field
      Dim FQD_SOURCE As String
      Dim SelectMultipleArrayState As Object
      Dim InErr As Boolean

      ContainerFields = New Recordset
      With ContainerFields.Fields
         .Append("id", DataTypeEnum.adInteger)
         .Append("COLUMN_NAME", DataTypeEnum.adVarChar, 100)
         .Append("adType", DataTypeEnum.adInteger)
         .Append("BASECATALOGNAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("BASESCHEMANAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("BASETABLENAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("BASECOLUMNNAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("FQD_COLUMN_SOURCE", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
      End With
      ContainerFields.Open()
      ' Each element is a raw table expression such as "Orders o" and may still carry spaces,
      ' brackets and an alias.
      FromTables = StripTablesFromSource(ContainerName, False)
      Loop1 = 0
      ' Equal bounds mean the source holds a single table, so the selection dialog is skipped.
      If LBound(FromTables) <> UBound(FromTables) Then

         ' Three rows are allocated but only rows 1 and 2 are filled: row 1 holds the array index
         ' as the id and row 2 the alias shown to the user.
         SelectMultipleArrayState = New Object(2, UBound(FromTables)) {}
         For LoopIndex = LBound(FromTables) To UBound(FromTables)
            FromTables(LoopIndex) = Trim(CStr(FromTables(LoopIndex)))

            SelectMultipleArrayState(1, LoopIndex) = LoopIndex
            SelectMultipleArrayState(2, LoopIndex) = StripOutAlias(CStr(FromTables(LoopIndex)))
         Next
         ' The check at the next step relies on the dialog returning the chosen id values, which
         ' are the FromTables indices placed in row 1.
         SelectMultipleResult = UserSelectMultiple(ArrayToIBrowsable(SelectMultipleArrayState, {"id", "Name"}), True, enumSelectMode.eMultiple, "Choose Table(s) to add Expressions from", Nothing, Nothing, Nothing, 0, "", {4000, 4000}, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
         ' Lets pending window messages be handled after the dialog closes and before the schema
         ' calls start.
         System.Windows.Forms.Application.DoEvents()
         ' A result that is not an array is treated as a cancel and raised as an error, so the
         ' caller gets no partial column list.
         If Not IsArray(SelectMultipleResult) Then
            Err.Raise(vbObjectError, , "User cancelled operation")
         End If
      Else

         FromTables(LBound(FromTables)) = Trim(CStr(FromTables(LBound(FromTables))))
         ' A one-element selection holding the only index lets the loop below treat the
         ' single-table case the same way as a user choice.
         SelectMultipleResult = New Object() {LBound(FromTables)}
      End If

      If IsArray(FromTables) Then

         For Loop2 = LBound(FromTables) To UBound(FromTables)

            If IsIn(SelectMultipleResult, Loop2) Then

               ' WHERE detection is made on the raw expression so the zero-row SELECT below
               ' appends with AND or with WHERE as needed.
               HasWhereClause = DoesContainWhereClause(FromTables(Loop2))

               SourceTable = StripOutTable(FromTables(Loop2))
               dbAlias = StripOutAlias(FromTables(Loop2))
               ' Restriction order for the columns rowset is catalog, schema, table, column, so
               ' only TABLE_NAME is constrained here.
               Criteria = New Object() {Nothing, Nothing, SourceTable, Nothing}
               On Error Resume Next
               SRs = Connection.OpenSchema(SchemaEnum.adSchemaColumns, Criteria)
               ' A provider that rejects the columns rowset or the restriction is not fatal; the
               ' error only flags the fallback to a direct query.
               InErr = Err.Number <> 0
               On Error GoTo 0

               If (Not InErr) Then
                  ' An empty schema result also switches to the direct query, which covers
                  ' providers that return no rows for the restriction.
                  InErr = (SRs.EOF And SRs.BOF)

               End If

               If GetByDirectQuery Then
                  InErr = True
               End If

               If Not InErr Then
                  While Not SRs.EOF

                     Loop1 = Loop1 + 1
                     ContainerFields.AddNew()

                     ContainerFields.Fields("id").Value = Loop1

                     ContainerFields.Fields("COLUMN_NAME").Value = MapNull(SRs.Fields("COLUMN_NAME"), "")
                     ContainerFields.Fields("adType").Value = MapNull(SRs.Fields("DATA_TYPE").Value, 0)
                     ' The base-name columns are filled with errors ignored, so a missing rowset
                     ' column leaves that field Null instead of stopping the build.
                     On Error Resume Next
                     ContainerFields.Fields("BASECATALOGNAME").Value = MapNull(SRs.Fields("TABLE_CATALOG").Value, "")
                     ContainerFields.Fields("BASESCHEMANAME").Value = MapNull(SRs.Fields("TABLE_SCHEMA").Value, "")
                     ContainerFields.Fields("BASETABLENAME").Value = dbAlias
                     ContainerFields.Fields("BASECOLUMNNAME").Value = MapNull(SRs.Fields("COLUMN_NAME").Value, "")

                     On Error GoTo 0

                     ' Alias and column are each quoted for the chosen standard; with standard 0
                     ' alias "o" and column "Id" give "[o].[Id]".
                     FQD_SOURCE = SQLWrap(ContainerFields.Fields("BaseTableName").Value, CInt(SQLStandardID)) & "." & SQLWrap(ContainerFields.Fields("Column_name").Value, CInt(SQLStandardID))

                     ' With standard 0 and an empty alias the text is "[].[Id]"; removing "[]"
                     ' leaves ".[Id]" and the loop below trims the leading dot, giving "[Id]".
                     FQD_SOURCE = Replace(FQD_SOURCE, "[]", "")
                     While Left(FQD_SOURCE, 1) = "." And Len(FQD_SOURCE) > 0
                        FQD_SOURCE = Mid(FQD_SOURCE, 2)
                     End While
                     ContainerFields.Fields("FQD_COLUMN_SOURCE").Value = FQD_SOURCE

                     ContainerFields.Update()
                     SRs.MoveNext()
                  End While
               Else
                  ' The appended "1 = 0" makes the query return no rows, so only its field
                  ' metadata is read; the raw expression, alias included, is placed after FROM.
                  SQLSelect = "SELECT * FROM " & FromTables(Loop2) & " " & IIf(HasWhereClause, "AND", "WHERE") & " 1 = 0"

                  ' The schema rowset may still be open when it was empty or bypassed, and it is
                  ' closed before the variable is reused.
                  If Not SRs Is Nothing AndAlso SRs.State = ObjectStateEnum.adStateOpen Then
                     SRs.Close()
                  End If
                  ' MaxRecords 1 caps the fetch, although the false condition already yields no
                  ' rows.
                  SRs = OpenWithMaximumFacilities(SQLSelect, Connection, 1)

                  For Each Field In SRs.Fields
                     Loop1 = Loop1 + 1
                     ContainerFields.AddNew()

                     ContainerFields.Fields("id").Value = Loop1
                     ContainerFields.Fields("COLUMN_NAME").Value = Field.Name
                     ContainerFields.Fields("adType").Value = Field.Type

                     On Error Resume Next
                     ' Base names come from provider field properties here; a provider that lacks
                     ' a property leaves the field Null because errors are ignored.
                     ContainerFields.Fields("BASECATALOGNAME").Value = MapNull(Field.Properties("BASECATALOGNAME"), "")
                     ContainerFields.Fields("BASESCHEMANAME").Value = MapNull(Field.Properties("BASESCHEMANAME"), "")
                     ContainerFields.Fields("BASETABLENAME").Value = dbAlias
                     ContainerFields.Fields("BASECOLUMNNAME").Value = MapNull(Field.Properties("BASECOLUMNNAME"), "")

                     On Error GoTo 0

                     FQD_SOURCE = SQLWrap(ContainerFields.Fields("BaseTableName").Value, CInt(SQLStandardID)) & "." & SQLWrap(Field.Name, CInt(SQLStandardID))

                     FQD_SOURCE = Replace(FQD_SOURCE, "[]", "")
                     While Left(FQD_SOURCE, 1) = "." And Len(FQD_SOURCE) > 0
                        FQD_SOURCE = Mid(FQD_SOURCE, 2)
                     End While
                     ContainerFields.Fields("FQD_COLUMN_SOURCE").Value = FQD_SOURCE

                     ContainerFields.Update()
                  Next
               End If
               ' Closing per table releases each rowset before the next selected table is read.
               If (SRs.State = ObjectStateEnum.adStateOpen) Then
                  SRs.Close()
                  SRs = Nothing
               End If
            End If
         Next
      End If
      Return ContainerFields
   End Function

   ''' <summary>
   ''' Returns column information for one container. Without GetByDirectQuery the provider columns
   ''' rowset is returned as is, in the provider's own layout (COLUMN_NAME, DATA_TYPE and so on).
   ''' With it, a zero-row query is run and reshaped by GetContainerDescription into the
   ''' id/COLUMN_NAME/adType layout, so callers see different columns depending on the flag.
   ''' </summary>
   Public Function GetFields(ByRef Connection As Connection, ByVal ContainerName As String, ContainerType As eContainerTypes, ByVal SQLStandardID As Integer, Optional GetByDirectQuery As Boolean = False, Optional SQLPlannerObject As CSQLPlanner = Nothing, Optional AppendSELECTIfRequired As Boolean = True) As Recordset
      Dim Result As Recordset
      '# Equivalent of GETCOLUMNS 
      If (Not GetByDirectQuery) Then
         Dim Criteria As Object
         Criteria = New Object() {Nothing, Nothing, ContainerName, Nothing}
         Result = Connection.OpenSchema(SchemaEnum.adSchemaColumns, Criteria)
      Else
         Dim SQL As String
         Result = New Recordset
         ' Stored procedures and SQL queries are run exactly as given; only table-like names get a
         ' SELECT wrapper.
         If (ContainerType = eContainerTypes.eStoredProc) Or (ContainerType = eContainerTypes.eSQLQuery) Then
            SQL = ContainerName
         Else
            Dim HasWhereClause As Boolean
            HasWhereClause = DoesContainWhereClause(ContainerName)
            ' When AppendSELECTIfRequired is False the container text is taken as already holding
            ' the start of the statement, and only the false condition is added.
            If AppendSELECTIfRequired Then
               SQL = "SELECT * FROM " & ContainerName & " "
            Else
               SQL = ContainerName & " "
            End If
            SQL = SQL & IIf(HasWhereClause, "AND", "WHERE") & " 1 = 0"
         End If

         If (SQLPlannerObject Is Nothing) Then
            ' MaxRecords 0 puts no row limit on the recordset; the condition itself keeps it
            ' empty.
            Result = OpenWithMaximumFacilities(SQL, Connection, 0)
         Else
            '# Use SQL planner
            SQLPlannerObject.SQL = SQL
            ' The planner is given the SQL through its SQL property and must run it in Exec; the
            ' returned recordset is reshaped the same way as the direct one.
            Result = SQLPlannerObject.Exec()
         End If
         Result = GetContainerDescription(Result, SQLStandardID, ContainerType, ContainerName)
      End If
      GetFields = Result
   End Function
   ''' <summary>
   ''' Turns the fields of any open recordset into one row per field in the shared column-list
   ''' layout, with ids numbered from 1 in field order. Rows are built from field metadata only, so
   ''' Data needs no rows.
   ''' </summary>
   Public Function GetContainerDescription(ByRef Data As Recordset, ByVal SQLStandardID As Integer, ContainerType As eContainerTypes, Optional ByVal ContainerName As String = "") As Recordset
      Dim ContainerFields As Recordset
      Dim Field As ADODB.Field
      Dim FQD_SOURCE As String
      Dim Loop1 As Integer

      ' A negative type means the caller never set one, and the error stops the build before any
      ' rows are made.
      If (ContainerType < 0) Then

         '# Program logic error
         Err.Raise(vbObjectError, "", "Program Logic Error: Invalid Container Type supplied to Schema Enquiry")

      End If

      ContainerFields = New Recordset
      With ContainerFields.Fields
         .Append("id", DataTypeEnum.adInteger)
         .Append("COLUMN_NAME", DataTypeEnum.adVarChar, 100)
         .Append("adType", DataTypeEnum.adInteger)
         .Append("BASECATALOGNAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("BASESCHEMANAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("BASETABLENAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("BASECOLUMNNAME", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
         .Append("FQD_COLUMN_SOURCE", DataTypeEnum.adVarChar, 100, FieldAttributeEnum.adFldIsNullable)
      End With
      ContainerFields.Open()

      Loop1 = 0
      For Each Field In Data.Fields
         Loop1 = Loop1 + 1
         ContainerFields.AddNew()

         ContainerFields.Fields("id").Value = Loop1
         ContainerFields.Fields("COLUMN_NAME").Value = Field.Name
         ContainerFields.Fields("adType").Value = Field.Type

         ' Base names are read from provider field properties with errors ignored, so providers
         ' that do not expose them leave Null fields.
         On Error Resume Next
         ContainerFields.Fields("BASECATALOGNAME").Value = MapNull(Field.Properties("BASECATALOGNAME"), "")
         ContainerFields.Fields("BASESCHEMANAME").Value = MapNull(Field.Properties("BASESCHEMANAME"), "")
         ContainerFields.Fields("BASETABLENAME").Value = MapNull(Field.Properties("BASETABLENAME"), "")
         ContainerFields.Fields("BASECOLUMNNAME").Value = MapNull(Field.Properties("BASECOLUMNNAME"), "")

         On Error GoTo 0

         Select Case (ContainerType)
            Case eContainerTypes.eTable
               ' Tables and views prefix the container name exactly as passed, unquoted, so
               ' "Orders" and field "Id" under standard 0 give "Orders.[Id]".
               FQD_SOURCE = ContainerName & "." & SQLWrap(Field.Name, SQLStandardID)
            Case eContainerTypes.eView
               FQD_SOURCE = ContainerName & "." & SQLWrap(Field.Name, SQLStandardID)
            Case eContainerTypes.eJoin
               ' Joins and ER models take the prefix from the provider's base table name, since
               ' fields there come from several tables.
               FQD_SOURCE = SQLWrap(ContainerFields.Fields("BaseTableName").Value, SQLStandardID) & "." & SQLWrap(Field.Name, SQLStandardID)
            Case eContainerTypes.eERModel
               FQD_SOURCE = SQLWrap(ContainerFields.Fields("BaseTableName").Value, SQLStandardID) & "." & SQLWrap(Field.Name, SQLStandardID)
         End Select
         ' Removes an empty bracket pair and then leading dots, so a missing prefix leaves just
         ' the quoted field name.
         FQD_SOURCE = Replace(FQD_SOURCE, "[]", "")
         While Left(FQD_SOURCE, 1) = "." And Len(FQD_SOURCE) > 0
            FQD_SOURCE = Mid(FQD_SOURCE, 2)
         End While
         ContainerFields.Fields("FQD_COLUMN_SOURCE").Value = FQD_SOURCE
         ContainerFields.Update()
      Next Field
      GetContainerDescription = ContainerFields
      ContainerFields = Nothing
      Return GetContainerDescription
   End Function

   Public Sub DebugProperties(ByRef O As Object)
      Dim Prop As ADODB.Property
      For Each Prop In O.Properties
      Next Prop
   End Sub
   ''' <summary>
   ''' Keeps DBNull as DBNull so callers can still test the result for null; any other value is
   ''' wrapped in the given delimiters.
   ''' </summary>
   Private Function WrapIfNotNull(value As Object, Optional ByVal LeftWrap As String = "[", Optional ByVal RightWrap As String = "]") As Object
      If IsDBNull(value) Then
         'Handle NULL by returning a NULL
         Return value
      End If
      Return LeftWrap & value & RightWrap
   End Function

   ''' <summary>
   ''' Plain concatenation with no escaping of the delimiters; Wrap("Orders") gives "[Orders]".
   ''' </summary>
   Public Function Wrap(value As Object, Optional ByVal LeftWrap As String = "[", Optional ByVal RightWrap As String = "]") As String
      Return CStr(LeftWrap & value & RightWrap)
   End Function

   ''' <summary>
   ''' Chooses the identifier quote pair from the SQL standard id and wraps the value with it: 0 and
   ''' 6 use square brackets; 2, 4, 5 and 7 use double quotes; 3 and 8 use none; 1 depends on the
   ''' global gblnUSeInvertedCommas. Ids outside 0 to 8 also give no quotes, so SQLWrap("Name", 6)
   ''' is "[Name]" and SQLWrap("Name", 9) is "Name".
   ''' </summary>
   Public Function SQLWrap(value As Object, ByVal SQLStandardID As Integer) As String
      Dim LeftWrap As String = ""
      Dim RightWrap As String = ""

      If SQLStandardID = 0 Then
         LeftWrap = "["
         RightWrap = "]"
      ElseIf SQLStandardID = 1 Then
         ' Access & Jet

         ' Note that Double Quotes are default ANSI-92
         If gblnUSeInvertedCommas Then
            LeftWrap = """"
            RightWrap = """"
         Else
            LeftWrap = ""
            RightWrap = ""
         End If
      ElseIf SQLStandardID = 2 Then
         ' MYSQL

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 3 Then
         ' MSSQL (Paradox Database)

         LeftWrap = ""
         RightWrap = ""
      ElseIf SQLStandardID = 4 Then
         'Oracle

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 5 Then
         'Pervasive PSQL

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 6 Then
         '# MSSQL

         LeftWrap = "["
         RightWrap = "]"
      ElseIf SQLStandardID = 7 Then
         'PostgreSQL

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 8 Then
         'Mock Data

         LeftWrap = ""
         RightWrap = ""
      End If
      Return CStr(Wrap(value, LeftWrap, RightWrap))
   End Function

   ''' <summary>
   ''' Returns one side of the same quote table as SQLWrap, the right side when RighHandWrapper is
   ''' True, so callers can build quoted names piece by piece; it covers ids 0 to 7.
   ''' </summary>
   Public Function SQLWrapper(ByVal SQLStandardID As Integer, Optional ByVal RighHandWrapper As Boolean = False) As String
      Dim LeftWrap As String
      Dim RightWrap As String

      If SQLStandardID = 0 Then
         LeftWrap = "["
         RightWrap = "]"
      ElseIf SQLStandardID = 1 Then
         ' Access & Jet

         ' Note that Double Quotes are default ANSI-92
         If gblnUSeInvertedCommas Then
            LeftWrap = """"
            RightWrap = """"
         Else
            LeftWrap = ""
            RightWrap = ""
         End If
      ElseIf SQLStandardID = 2 Then
         ' MYSQL

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 3 Then
         ' MSSQL (Paradox Database)

         LeftWrap = ""
         RightWrap = ""
      ElseIf SQLStandardID = 4 Then
         'Oracle

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 5 Then
         'Pervasive PSQL

         LeftWrap = """"
         RightWrap = """"
      ElseIf SQLStandardID = 6 Then
         'MS SQl

         LeftWrap = "["
         RightWrap = "]"
      ElseIf SQLStandardID = 7 Then
         'PostgreSQl

         LeftWrap = """"
         RightWrap = """"
      End If
      Return CStr(IIf(RighHandWrapper, RightWrap, LeftWrap))
   End Function
   Public Function IsValidCatalogName(value As String) As Boolean
      '   The property value you've assigned to the Catalog parameter cannot contain
      '   the colon (:) or backslash (\) character.
      If InStr(value, ":") Or InStr(value, "\") Then
         Return False
      Else
         Return True
      End If
   End Function

   ''' <summary>
   ''' Opens SQL on the connection with a keyset cursor and the given row cap, where 0 means no cap.
   ''' For the multiple-step error code it retries once on a fresh recordset with default open
   ''' options and error handling off, so a second failure propagates directly. Any other error is
   ''' pushed onto the project's error stack and raised again through PopError.
   ''' </summary>
   Private Function OpenWithMaximumFacilities(ByRef SQL As String, ByRef Conn As Connection, Optional ByVal MaxRecords As Integer = 0) As Recordset
      Dim RS As Recordset
      Dim OpenCursorType As CursorTypeEnum
      RS = New Recordset
      ' Error trapping stays on after a successful open until the function returns.
      On Error Resume Next
      '# Direct table cursors seems very unstable
      OpenCursorType = CursorTypeEnum.adOpenKeyset
      RS.MaxRecords = MaxRecords
      RS.Open(SQL, Conn, OpenCursorType)
      If Err.Number <> 0 Then
         If Err.Number = -2147217887 Then
            ' Multiple-step operation generated errors.
            On Error GoTo 0
            RS = New Recordset
            RS.Open(SQL, Conn)
         Else
            PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
            On Error GoTo 0
            PopError(CError.RaiseActions.eRaiseAndClear)
         End If
      End If
      Return RS
   End Function
   ''' <summary>
   ''' Upper-cases the text and looks for WHERE with a space or CRLF on each side; only those
   ''' boundaries count, so "Orders WHERE x = 1" matches and text that starts with "WHERE" does not.
   ''' </summary>
   Public Function DoesContainWhereClause(ByVal JoinSQL As String) As Boolean
      JoinSQL = UCase(JoinSQL)
      Dim Result As Boolean
      Result = InStr(JoinSQL, " WHERE ") > 0 Or InStr(JoinSQL, vbCrLf & "WHERE ") > 0 Or InStr(JoinSQL, " WHERE" & vbCrLf) > 0 Or InStr(JoinSQL, vbCrLf & "WHERE" & vbCrLf) > 0
      Return Result
   End Function
   Public Function GetEscapeSequence()
      ' NOT USED YET

   End Function

   ' Returns in an array
   Public Function StripTablesFromSource(ByVal ContainerSource As String, ByVal Aliases As Boolean)
      ' Turns a FROM source into an array of table expressions, one per joined table, each still
      ' with any quoting and alias. For example "Orders o INNER JOIN Customers c ON o.cid = c.id
      ' WHERE o.x = 1" becomes "Orders o" and "Customers c".
      Dim blnUseAliase As Boolean
      Dim JoinSQL As String

      JoinSQL = ContainerSource

      ' Line breaks become spaces and repeated spaces collapse, so the keyword searches below can
      ' rely on single-space separators.
      JoinSQL = Replace(JoinSQL, vbCrLf, " ")
      While InStr(JoinSQL, "  ") > 0
         JoinSQL = Replace(JoinSQL, "  ", " ")
      End While

      JoinSQL = Replace(JoinSQL, vbCrLf, "  ")

      ' Remove "SELECT" Where clause from FROM clause - everything from WHERE.
      Dim LeftTil As Integer
      ' Always match from first character of "WHERE" clause (if the WHERE clause does not begin with "(" as arguments should)
      LeftTil = InStr(1, JoinSQL, " where ", vbTextCompare) - 1

      ' Strip out where clause
      If LeftTil > 0 Then JoinSQL = Left(JoinSQL, LeftTil)

      ' Parentheses are removed so nested joins flatten into one run of table expressions.
      JoinSQL = Replace(JoinSQL, "(", "")
      JoinSQL = Replace(JoinSQL, ")", "")


      ' Neatly swap out INNER JOIN FOR JOIN (prior to stripping out ON Criteria, otherwise
      ' make a selection of UCASE and LCase
      ' Replaced with vbTextCompare to remove duplicating

      JoinSQL = Replace(JoinSQL, " INNER JOIN ", ",", 1, -1, vbTextCompare)


      JoinSQL = Replace(JoinSQL, " LEFT JOIN ", ",", 1, -1, vbTextCompare)
      JoinSQL = Replace(JoinSQL, " LEFT OUTER JOIN ", ",", 1, -1, vbTextCompare)
      JoinSQL = Replace(JoinSQL, " FULL OUTER JOIN ", ",", 1, -1, vbTextCompare)
      JoinSQL = Replace(JoinSQL, " RIGHT OUTER JOIN ", ",", 1, -1, vbTextCompare)
      JoinSQL = Replace(JoinSQL, " RIGHT JOIN ", ",", 1, -1, vbTextCompare)
      JoinSQL = Replace(JoinSQL, " CROSS JOIN ", ",", 1, -1, vbTextCompare)
      JoinSQL = Replace(JoinSQL, " JOIN ", ",", 1, -1, vbTextCompare)

      ' Each pass cuts from the space before " ON " up to the next comma, or to the end when there
      ' is none, removing one join condition; "A a,B b ON a.id = b.id,C c" becomes "A a,B b,C c".
      LeftTil = CInt(InStr(1, JoinSQL, " ON ", vbTextCompare)) - 1
      While LeftTil > 0
         Dim intOff2 As Integer
         intOff2 = InStr(LeftTil, JoinSQL, ",", vbTextCompare)
         If Not intOff2 > 0 Then intOff2 = Len(JoinSQL) + 1
         JoinSQL = Left(JoinSQL, LeftTil) & Mid(JoinSQL, intOff2)
         LeftTil = InStr(1, JoinSQL, " ON ", vbTextCompare) - 1
      End While

      ' End neatly swap out inner join

      blnUseAliase = False
      JoinSQL = RTrim(JoinSQL)
      ' One trailing comma is dropped so Split does not return an empty last element; the elements
      ' may still have spaces around them.
      JoinSQL = CStr(IIf(Right(JoinSQL, 1) = ",", Left(JoinSQL, Len(JoinSQL) - 1), JoinSQL))
      ' Generate a list of tables from the list of tables
      Return Split(JoinSQL, ",")
   End Function
   ''' <summary>
   ''' Returns the alias from a table expression, or the table name when there is none. Quoting is
   ''' taken from the first "[" or, failing that, a double quote; unquoted text uses a space as the
   ''' closing mark. "[Orders] AS [O]" gives "O", "Orders AS o" gives "o" and "Orders" gives
   ''' "Orders".
   ''' </summary>
   Private Function StripOutAlias(ByVal TableExpression As String)
      Dim Escape1 As String
      Dim Escape2 As String
      Dim Right1 As String
      Dim Stringend1 As Integer

      If InStr(TableExpression, "[") > 0 Then
         Escape1 = "["
         Escape2 = "]"
      ElseIf InStr(TableExpression, """") > 0 Then
         Escape1 = """"
         Escape2 = """"
      Else
         Escape1 = ""
         Escape2 = " "
      End If
      ' Change position of trim to take advantage of return statement
      TableExpression = Trim(TableExpression)
      If Escape1 > "" Then

         ' Right1 is where the opening quote sits, or 1 for unquoted text, and the closing mark is
         ' looked for after it.
         Right1 = CStr(InStr(TableExpression, Escape1))
      Else

         Right1 = CStr(1)
      End If

      Stringend1 = InStr(CInt(Right1) + 1, TableExpression, Escape2)
      ' A quoted name followed by "." is a schema: "[dbo].[Orders] AS [O]" is read as "[Orders] AS [O]".
      While Escape1 > "" And Stringend1 > 0 And Mid(TableExpression, Stringend1 + 1, 1) = "."
         TableExpression = Mid(TableExpression, Stringend1 + 2)
         Right1 = CStr(InStr(TableExpression, Escape1))
         Stringend1 = InStr(CInt(Right1) + 1, TableExpression, Escape2)
      End While
      ' A closing mark found before the end of the text means something follows the name, which is
      ' taken as the alias; a mark at the very end means the expression is only a quoted name.
      If Right1 > 0 And Stringend1 > 0 Then
         If Stringend1 = Len(TableExpression) Then
            ' This must be because the entity is within square brackets - as is NOT POSSIBLE for an
            ' alias to be followed immediately adjacent to a right square bracket - , then it must be
            ' a SCHEMA or TABLE name within a FQTD that happens to be at the end of the string
            ' We're dealing with an Entity withing square brackets -it occurs at the end of the string
         Else
            ' We're dealing with an Alias - it is ket by whitespace, and confined

            TableExpression = Mid(TableExpression, Stringend1)
            TableExpression = Replace(TableExpression, " AS ", " ", 1, -1, vbTextCompare)
         End If
      End If
      TableExpression = Replace(TableExpression, Escape1, "")

      TableExpression = Replace(TableExpression, Escape2, "")

      TableExpression = Trim(TableExpression)
      Return TableExpression
   End Function
   '# Similar to Strip Out Alias apart from use of LEFT instead of MID
   Private Function StripOutTable(ByVal TableExpression As String)
      Dim Escape1 As String
      Dim Escape2 As String
      Dim Right1 As String
      Dim Stringend1 As Integer

      If InStr(TableExpression, "[") > 0 Then
         Escape1 = "["
         Escape2 = "]"
      ElseIf InStr(TableExpression, """") > 0 Then
         Escape1 = """"
         Escape2 = """"
      Else
         Escape1 = ""
         Escape2 = " "
      End If
      ' Change position of trim to take advantage of tail end return statement
      TableExpression = Trim(TableExpression)
      If Escape1 > "" Then

         Right1 = CStr(InStr(TableExpression, Escape1))
      Else

         Right1 = CStr(1)
      End If

      ' For unquoted text Escape2 is a space, so the first space ends the name; for bracketed
      ' names only "]" ends it, so spaces inside brackets are kept.
      Stringend1 = InStr(CInt(Right1) + 1, TableExpression, Escape2)
      ' A quoted name followed by "." is a schema: "[dbo].[Orders] AS [O]" is read as "[Orders] AS [O]".
      While Escape1 > "" And Stringend1 > 0 And Mid(TableExpression, Stringend1 + 1, 1) = "."
         TableExpression = Mid(TableExpression, Stringend1 + 2)
         Right1 = CStr(InStr(TableExpression, Escape1))
         Stringend1 = InStr(CInt(Right1) + 1, TableExpression, Escape2)
      End While

      If Right1 > 0 And Stringend1 > 0 Then
         If Stringend1 = Len(TableExpression) Then
            ' This must be because the entity is within square brackets - as is NOT POSSIBLE for an
            ' alias to be followed immediately adjacent to a right square bracket - , then it must be
            ' a SCHEMA or TABLE name within a FQTD that happens to be at the end of the string
            ' We're dealing with an Entity withing square brackets -it occurs at the end of the string

            '# No need to alter
         Else

            ' We're dealing with an Alias - it is ket by whitespace, and confined.. therefore remove it.

            TableExpression = Left(TableExpression, Stringend1)
         End If
      End If
      ' We have to account for table name containing alias spaces
      ' Thus:  [Geo : Country] AS [B]

      TableExpression = Replace(TableExpression, Escape1, "")

      TableExpression = Replace(TableExpression, Escape2, "")

      TableExpression = Trim(TableExpression)
      Return TableExpression
   End Function
   ''' <summary>
   ''' Uses an ADOX catalog on the given connection and compares each table name with TableName
   ''' exactly, stopping at the first match; it returns False when nothing matches.
   ''' </summary>
   Public Function DoesTableExist(ByRef TableName As String, ByRef Conn As Connection) As Boolean
      Dim Cat As New ADOX.Catalog
      Dim Tbl As ADOX.Table

      DoesTableExist = False

      With Cat
         .ActiveConnection = Conn
         For Each Tbl In .Tables
            If (Tbl.Name = TableName) Then
               DoesTableExist = True
               Exit For
            End If
         Next Tbl
      End With

   End Function
   ''' <summary>
   ''' Maps a fixed set of driver names to small integer ids; two different names both map to 3, and
   ''' any name not listed gives 0.
   ''' </summary>
   Function GetProblematicDriverIDFromName(ByVal Name As String) As Integer
      If Name = "Sage Line 50 v14" Then
         Return 2
      ElseIf Name = "Sage Line 50 v13" Then
         Return 1
      ElseIf Name = "Sage Line 50 v15" Then
         Return 3
      ElseIf Name = "Sage 50 v15" Then
         Return 3
      Else
         Return 0
      End If
   End Function

   '@Description "List of Tables from Tables in Source From Clause. Not properly implemented (uses SQLPlanner code)"
   Function GetTableListFromSourceFrom(ByVal SourceFrom As String) As Object

      Dim RetArr
      Dim Loop1 As Integer


      RetArr = StripTablesFromSource(SourceFrom, False)

      For Loop1 = LBound(RetArr) To UBound(RetArr)
         '# Strip out the alias
         RetArr(Loop1) = StripOutTable(RetArr(Loop1))

      Next
      GetTableListFromSourceFrom = RetArr
   End Function
End Module
