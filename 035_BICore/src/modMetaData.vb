Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports PLLIB.CXLEntAdmin.modIxsaNixAdmin
Imports PLLIB.CXLEntAdmin.CXLEntReport
Imports PLLIB.CXLEntAdmin.CXLEntExpr
Imports PLLIB.CXLEntAdmin.CXLEntPVS
Imports PLLIB.CXLogin
Imports PLLIB.CXLEntAdmin.CXLEntRep
Imports PLLIB.CXLEntAdmin
Imports PLRESLIB
Imports PLLIB
Imports CALENDARlib

Imports PLWFLOW

Module modMetaData


#Region "Data"


    ''' <summary>
    ''' Reads the source column of one container row by id; the id is an Integer, so it is
    ''' concatenated into the SQL text without quoting, and GetDataValue hands back whatever single
    ''' value that query yields.
    ''' </summary>
    Public Function GetContainerSource(ID As Integer) As String

        Dim strSQLString As String
        strSQLString = "SELECT source FROM [container] WHERE id = " & ID & ";"
        GetContainerSource = GData.GetDataValue(strSQLString)
    End Function

    Public Function GetReportContainer(ID As Integer) As String


        Dim strSQLString As String
        strSQLString = "SELECT c.source" & vbNewLine &
                        "FROM report r " & vbNewLine &
                        "INNER JOIN report_entity re on r.id =re.report_id " & vbNewLine &
                        "INNER JOIN container c " & vbNewLine &
                        "ON re.entity_id = c.id " & vbNewLine &
                        "WHERE report_entity_type_id = " & eRptEntityTypes.eRptEntity_SourceContainer & " " & vbNewLine &
                        "AND r.id = " & ID & " " & vbNewLine &
                         ";"
        ' Joins report to its report_entity rows and each entity to its container through WHERE
        ' conditions, keeping only the entity of the source-container type for the given report
        ' id, so the result is that report's source container's source text.
        strSQLString = "SELECT c.source" & vbNewLine &
                        "FROM report r, report_entity re,  container c " & vbNewLine &
                        "WHERE r.id =re.report_id " & vbNewLine &
                        "AND re.entity_id = c.id " & vbNewLine &
                        "AND report_entity_type_id = " & eRptEntityTypes.eRptEntity_SourceContainer & " " & vbNewLine &
                        "AND r.id = " & ID & " " & vbNewLine &
                         ";"
        ' GetDataValue returns a single value from the query; if a report has more than one
        ' source-container entity, only the value GetDataValue picks is returned.
        GetReportContainer = GData.GetDataValue(strSQLString)
    End Function

    ''' <summary>
    ''' Returns one of two shapes: with no field list it returns the live Recordset of the container
    ''' row, which the caller then owns and must close; with a field list it returns an array of
    ''' that row's values in the same order as the field names, and closes the recordset itself.
    ''' </summary>
    Public Function GetContainerData(ContainerID As Integer, Optional arrFieldsAsArray As Object = Nothing)
        Dim strSQL As String
        strSQL = "SELECT * FROM [container] WHERE id = " & ContainerID & ";"
        Dim rst As Recordset = GData.GetDataRecordset(strSQL)

        ' IsNothing is the only switch between the two return shapes, so passing an empty array
        ' still takes the array branch.
        If IsNothing(arrFieldsAsArray) Then
            GetContainerData = rst
        Else
            Dim arrFieldData
            ' The result array is sized from UBound only, so it is zero-based. An input such as
            ' {"name", "source"} gives a two-element result {name value, source value}.
            ReDim arrFieldData(UBound(arrFieldsAsArray))
            Dim i As Integer
            For i = LBound(arrFieldsAsArray) To UBound(arrFieldsAsArray)
                ' Values come from the current, first row with no EOF check, so a matching
                ' container row must exist before a field list is passed.
                arrFieldData(i) = rst.Fields(arrFieldsAsArray(i)).Value
            Next
            rst.Close()
            GetContainerData = arrFieldData
        End If

        ' Only the local reference is cleared here; in the recordset branch the object already
        ' assigned as the return value stays open for the caller.
        rst = Nothing

    End Function

    ''' <summary>
    ''' Same two-shape contract as GetContainerData, applied to one connection_info row: a live
    ''' recordset when no field list is given, otherwise a zero-based array of the first row's
    ''' values with the recordset closed.
    ''' </summary>
    Public Function GetConnectionInfoData(ConnectionID As Integer, Optional arrFieldsAsArray As Object = Nothing)
        Dim strSQL As String
        strSQL = "SELECT * FROM connection_info WHERE id = " & ConnectionID & ";"
        Dim rst As Recordset = GData.GetDataRecordset(strSQL)

        If IsNothing(arrFieldsAsArray) Then
            GetConnectionInfoData = rst
        Else
            Dim arrFieldData
            ReDim arrFieldData(UBound(arrFieldsAsArray))
            Dim i As Integer
            For i = LBound(arrFieldsAsArray) To UBound(arrFieldsAsArray)
                arrFieldData(i) = rst.Fields(arrFieldsAsArray(i)).Value
            Next
            rst.Close()
            GetConnectionInfoData = arrFieldData
        End If

        rst = Nothing

    End Function

    ''' <summary>
    ''' Builds one query over report_entity for one or several reports, joining each entity to its
    ''' expression and returning display, filter, parameter and aggregate entities in sequence
    ''' order. The result is either the live recordset or, given a field list, an array of the first
    ''' row's values.
    ''' </summary>
    Public Function GetReportExpressionData(arrReportIDs As Object, Optional arrFieldsAsArray As Object = Nothing, Optional OmitSysVars As Boolean = True)
        Dim strSQL As String
        Dim rst As Recordset

        ' Do we support the use of the Lookup fields ?
        Dim DoesReportSupportLookUps As Boolean
        ' This feature check decides whether the real lookup columns are read from expression or
        ' constant placeholders are selected; both paths yield columns named lookup and
        ' lookup_type, so callers see the same recordset shape either way.
        DoesReportSupportLookUps = FeatureSupported(13)

        ' Expression columns are aliased with an expression_ prefix so they stay distinct from the
        ' report_entity.* columns appended later, several of which share plain names such as id
        ' and name.
        strSQL = "SELECT " & vbNewLine &
                  "expression.id AS expression_id, " & vbNewLine &
                  "expression.name AS expression_name, " & vbNewLine &
                  "expression.source AS expression_source, " & vbNewLine &
                  "expression.is_raw_field AS is_raw_field, " & vbNewLine &
                  "expression.use_dropdown AS use_dropdown, " & vbNewLine &
                  "expression.adType AS adType, " & vbNewLine &
                  "expression.input_mask AS input_mask, " & vbNewLine

        ' A null lookup_type is replaced by the eSimple display type in SQL, so readers of
        ' lookup_type never meet a null; the two branches differ only in the null-handling syntax
        ' each database engine accepts.
        If DoesReportSupportLookUps Then

            ' If we support this a Row in the Metadata is orced to be created, therefor this field will
            ' not be NULL, by default however the field can be expected to be Null, then we need to 
            ' default it to no as we default it in our Expression Editor Control

            If GSesh("SQLSVD") Or GSesh("SQLCESVD") Then
                ' The SQL-engine sessions get COALESCE, which those engines accept for defaulting
                ' a null column.
                strSQL = strSQL &
                                  "expression.lookup AS lookup, " & vbNewLine &
                                  "COALESCE(expression.lookup_type," & CXLentExpr.eExprLookupDisplayType.eSimple & ") AS lookup_type, " & vbNewLine
            Else
                ' The remaining engine gets the Jet-style IIF(ISNULL(...)) form, which gives the
                ' same default as the COALESCE branch.
                strSQL = strSQL &
                                  "expression.lookup AS lookup, " & vbNewLine &
                                  "IIF(ISNULL(expression.lookup_type)," & CXLentExpr.eExprLookupDisplayType.eSimple & ",expression.lookup_type) AS lookup_type, " & vbNewLine

            End If

        Else

            ' in the case of pervasive DB's we need to define the Field that we do get back
            ' the Descriptions thereto and lookup types
            strSQL = strSQL &
                              "'' AS lookup, " & vbNewLine &
                              "" & CXLentExpr.eExprLookupDisplayType.eSimple & " AS lookup_type, " & vbNewLine

        End If

        ' The LEFT JOIN keeps report_entity rows whose entity_id matches no expression; those rows
        ' come back with null expression columns instead of being dropped. report_entity.name gets
        ' its own alias so it can be read by name beside expression_name.
        strSQL = strSQL &
                  "report_entity.name AS report_entity_name, " & vbNewLine &
                  "report_entity.* " & vbNewLine &
                  "FROM report_entity " & vbNewLine &
                  "LEFT JOIN expression  " & vbNewLine &
                  "ON report_entity.entity_id = expression.id " & vbNewLine

        ' Ensure it is an Array
        If Not IsArray(arrReportIDs) Then
            ' A single report id is wrapped into a one-element array so the loop below always
            ' works on an array; passing 7 gives {7} and then the list "7".
            arrReportIDs = New Object() {arrReportIDs}
        End If

        Dim strIDs As String
        Dim i As Integer
        ' Joins the ids with ", " and no separator before the first; {3, 8, 12} becomes "3, 8,
        ' 12", which is dropped into the IN clause below.
        For i = LBound(arrReportIDs) To UBound(arrReportIDs)
            If Not i = LBound(arrReportIDs) Then strIDs = strIDs & ", "
            strIDs = strIDs & arrReportIDs(i)
        Next

        ' Only the six listed entity types are returned; columns, sorts, output targets and union
        ' or cube entities are excluded by this IN list.
        strSQL = strSQL &
                  "WHERE report_entity.report_id IN (" & strIDs & ") " & vbNewLine &
                  "AND report_entity.report_entity_type_id IN (" & eRptEntityTypes.eRptEntity_Display & "," & eRptEntityTypes.eRptEntity_Filter & "," & eRptEntityTypes.eRptEntity_Parameter & "," & eRptEntityTypes.eRptEntity_Aggregate & "," & eRptEntityTypes.eRptEntity_AggregateFilter & "," & eRptEntityTypes.eRptEntity_AggregateParameter & ") " & vbNewLine


        If OmitSysVars Then
        End If

        ' Ordering by sequence_id gives callers the entities in their stored sequence, which the
        ' field-list branch relies on because it reads only the first row.
        strSQL = strSQL &
                 "ORDER BY report_entity.sequence_id "


        ' Sessions flagged SQLSVD fetch through the client-cursor variant of the data call; every
        ' other session uses the default recordset call.
        If GSesh("SQLSVD") Then
            rst = GData.GetDataRecordset_ClientCursor(strSQL)
        Else
            rst = GData.GetDataRecordset(strSQL)
        End If

        ' Same two-shape return as GetContainerData: the live recordset when no field list is
        ' given, otherwise a zero-based array read from the first row, after which the recordset
        ' is closed.
        If IsNothing(arrFieldsAsArray) Then
            GetReportExpressionData = rst
        Else
            Dim arrFieldData
            ReDim arrFieldData(UBound(arrFieldsAsArray))
            Dim fieldIndex As Integer
            For fieldIndex = LBound(arrFieldsAsArray) To UBound(arrFieldsAsArray)
                arrFieldData(fieldIndex) = rst.Fields(arrFieldsAsArray(fieldIndex)).Value
            Next
            rst.Close()
            GetReportExpressionData = arrFieldData
        End If

        rst = Nothing

    End Function


#End Region

#Region "Data Extractions"


    ''' <summary>
    ''' Counts the parameter entities of one report; the COUNT result is converted to Integer on
    ''' return.
    ''' </summary>
    Public Function GetReportParameterCount(ReportID As Integer) As Integer
        GetReportParameterCount = GData.GetDataValue("SELECT COUNT(*) FROM [report_entity] WHERE report_id = " & ReportID & " AND report_entity_type_id = " & eRptEntityTypes.eRptEntity_Parameter)
    End Function


    ''' <summary>
    ''' Returns the live recordset of expression names for the report's column entities in sequence
    ''' order; the INNER JOIN drops column entities with no matching expression, and the caller must
    ''' close the recordset.
    ''' </summary>
    Public Function GetReportAliases(ReportID As Integer) As Object

        Dim strSQL As String
        strSQL = "SELECT " & vbNewLine &
                  "expression.name AS expression_name " & vbNewLine &
                  "FROM report_entity " & vbNewLine &
                  "INNER JOIN expression  " & vbNewLine &
                  "ON report_entity.entity_id = expression.id " & vbNewLine &
                  "WHERE report_entity.report_id = " & ReportID & " " & vbNewLine &
                  "AND report_entity.report_entity_type_id = " & eRptEntityTypes.eRptEntity_Column & " " & vbNewLine &
                   "ORDER BY report_entity.sequence_id "

        Dim rst As Recordset

        rst = GData.GetDataRecordset(strSQL)

        GetReportAliases = rst


    End Function

    ' Returns the column names; where a column name was generated by the system (@...@),
    ' expression_name in the returned recordset points to the proper name
    Private Function ApplySystemVariableAliasing(ByRef rstData As Recordset, ByVal ReturnOriginalOnError As Boolean) As Recordset


        ' The error handler is armed only when ReturnOriginalOnError is True; otherwise any error
        ' inside this routine propagates to the caller.
        If ReturnOriginalOnError Then On Error GoTo HandleError

        ' EOF and BOF together mean an empty recordset, which is handed back untouched.
        If Not (rstData.EOF And rstData.BOF) Then


            Dim rst As Recordset
            Dim blnFound As Boolean
            blnFound = False

            ' look for a record with a system generated column name
            rstData.MoveFirst()
            ' Scans rows from the start until the first one whose first field both starts and ends
            ' with "@"; "@COMPANY@" matches, while "@COMPANY" or "COMPANY@" do not.
            Do
                Dim f As Field
                ' The test uses the first column of the recordset, whatever its name, while the
                ' rewrite below targets expression_name, so callers must supply recordsets whose
                ' first column is the one holding the names.
                f = rstData.Fields(0)

                If (Left(f.Value, 1) = "@" And Right(f.Value, 1) = "@") Then
                    blnFound = True
                    Exit Do
                End If
                rstData.MoveNext()
            Loop Until (rstData.EOF)

            ' Rewinding here means the caller always gets the recordset positioned at its first
            ' row, whether or not a copy is made.
            rstData.MoveFirst()


            ' point to the proper name of each system generated column name
            ' a single row cannot be corrected in place, so the data is copied
            ' to a temporary recordset and the temporary recordset is updated

            If blnFound Then

                ' The source recordset cannot be written in place, so it is copied through a
                ' temporary file into a recordset opened with optimistic locking; False keeps the
                ' original open so the error handler can still fall back to it.
                rst = CloneRecordsetViaTempFile(rstData, False)

                rst.MoveFirst()
                ' Once any system-named row has been found, every row's expression_name is passed
                ' through SubstituteSysVars and saved with Update, not only the rows that matched.
                Do
                    rst.Fields("expression_name").Value = SubstituteSysVars(rst.Fields("expression_name").Value)
                    rst.Update()
                    rst.MoveNext()
                Loop Until (rst.EOF)

                ' The copy is rewound before it is returned so callers start reading at its first
                ' row.
                rst.MoveFirst()

                ApplySystemVariableAliasing = rst
            Else
                ApplySystemVariableAliasing = rstData
            End If

        Else
            'NO records ?..just return whet you get ..
            ApplySystemVariableAliasing = rstData
        End If

        Exit Function

' On an error the original recordset is rewound if it is still open and returned as is, so the
' caller gets the names without aliasing instead of an exception.
HandleError:

        If (Not rstData Is Nothing) Then
            If (rstData.State = ADODB.ObjectStateEnum.adStateOpen) Then
                rstData.MoveFirst()
            End If
        End If
        ApplySystemVariableAliasing = rstData

        ' Clearing Err keeps the handled error from leaking into the caller's later Err checks.
        Err.Clear()

    End Function

    ''' <summary>
    ''' Same query as GetReportAliases, but returns the expression source instead of its name; the
    ''' recordset is returned open for the caller to close.
    ''' </summary>
    Public Function GetReportColumnSourceNames(ReportID As Integer) As Object

        Dim strSQL As String
        strSQL = "SELECT " & vbNewLine &
                  "expression.source  " & vbNewLine &
                  "FROM report_entity " & vbNewLine &
                  "INNER JOIN expression  " & vbNewLine &
                  "ON report_entity.entity_id = expression.id " & vbNewLine &
                  "WHERE report_entity.report_id = " & ReportID & " " & vbNewLine &
                  "AND report_entity.report_entity_type_id = " & eRptEntityTypes.eRptEntity_Column & " " & vbNewLine &
                  "ORDER BY report_entity.sequence_id "

        Dim rst As Recordset

        rst = GData.GetDataRecordset(strSQL)

        GetReportColumnSourceNames = rst


    End Function


    ''' <summary>
    ''' Takes the maximum sequence_id over the whole report_entity table, not one report. An empty
    ''' table yields null, which fails IsNumeric and so returns 0; a maximum of 42 returns 42.
    ''' </summary>
    Public Function GetMaxSequenceID() As Integer

        Dim varRet As Object = GData.GetDataValue("SELECT MAX(sequence_id) FROM report_entity;")
        If IsNumeric(varRet) = False Then
            GetMaxSequenceID = 0
        Else
            GetMaxSequenceID = CInt(varRet)
        End If
    End Function

    ''' <summary>
    ''' The table name is bracketed and inserted as given, so callers pass a real table name such as
    ''' role; only a Nothing result is mapped to "", and any other value is returned as the name.
    ''' </summary>
    Public Function GetEntityName(ByVal EntityTableName As String, ByVal ID As Integer) As String

        Dim varRet As Object
        varRet = GData.GetDataValue("SELECT name FROM [" & EntityTableName & "] WHERE id = " & ID)
        If IsNothing(varRet) Then
            GetEntityName = ""
        Else
            GetEntityName = varRet
        End If

    End Function


    ''' <summary>
    ''' Single quotes in the role name are doubled before it is placed inside the quoted SQL
    ''' literal; "o'neil" becomes 'o''neil'.
    ''' </summary>
    Public Function GetRole(ByVal RoleName As String, Optional TenantID As Integer = -1) As Integer
        RoleName = Replace(RoleName, "'", "''")
        Dim varRoleID As Object
        ' A TenantID of -1 means any tenant; any other value limits the match to roles linked to
        ' that tenant through tenant_roles. TOP 1 takes a single row when names repeat.
        If TenantID = -1 Then
            varRoleID = GData.GetDataValue("SELECT TOP 1 id FROM [role] WHERE name = '" & RoleName & "'")
        Else
            varRoleID = GData.GetDataValue("SELECT TOP 1 role.id FROM role INNER JOIN tenant_roles ON role.id = tenant_roles.role_id WHERE role.name = '" & RoleName & "' AND tenant_roles.tenant_id = " & TenantID)
        End If
        ' -1 signals that no role was found, so callers must test for -1 before using the id.
        If IsNothing(varRoleID) Then
            GetRole = -1
        Else
            GetRole = CInt(varRoleID)
        End If
    End Function

    ''' <summary>
    ''' Works out the licence level from the company serial number, literal serial and company
    ''' pairs, or product-specific checks, in a fixed order where the first matching branch wins.
    ''' Some branches also write session values and the trial globals, and with ThrowErrors set,
    ''' expired or invalid states raise named errors instead of returning a level.
    ''' </summary>
    Public Function GetLicenseType(Optional ThrowErrors As Boolean = True) As Integer
        If gblnTracing Then
            TraceLogMsg("GetLicenseType", "CALL ROUTINE")
        End If

        Dim varLevel As Object
        Dim varSerial As Object
        Dim varCompany As Object
        Dim objRegCheck As Object
        Dim strError As String
        Dim blnFreeLicense As Boolean
        Dim blnReadCompany As Boolean
        Dim blnUsesOwnLicensing As Boolean

        ' Decides whether the company table is read at all: outside BICore it always is; inside
        ' BICore only when the integrator uses its own licensing, which is also when
        ' blnUsesOwnLicensing is set.
        If IsBICore() Then
            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                blnReadCompany = True
                blnUsesOwnLicensing = True
            Else
                blnReadCompany = False
                blnUsesOwnLicensing = False
            End If
        Else
            blnReadCompany = True
        End If

        ' When the company table is not read, varSerial and varCompany stay Nothing, so every
        ' literal serial comparison below fails and the decision falls to the product checks.
        If blnReadCompany Then
            varSerial = GData.GetDataValue("SELECT serial_number FROM company;")
            varCompany = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
        End If

        ' The license level is held at the end of the serial number
        If Len(varSerial) > 2 Then
            ' Reversing the serial puts the level digit first; for a serial ending in "_4" the
            ' reversed text starts "4_", so the second character is "_" and the level becomes "4".
            varLevel = StrReverse(varSerial)
            ' Without "_" in second place, varLevel keeps the whole reversed serial, so an
            ' all-digit serial such as "12345" becomes 54321, which is numeric but not a listed
            ' level and therefore gives eLowEnd.
            If Mid(varLevel, 2, 1) = "_" Then
                varLevel = Left(varLevel, 1)
            End If
        End If

        ' An unread or short serial leaves varLevel at Nothing, which compares equal to "", so it
        ' becomes DBNull and fails the IsNumeric test.
        If varLevel = "" Then
            varLevel = DBNull.Value
        End If

        ' A numeric level counts only if it equals one of the enum values listed; the enum numbers
        ' its members from zero in declaration order, so "1" gives eHighEnd and "9" falls back to
        ' eLowEnd.
        If IsNumeric(varLevel) Then
            varLevel = CInt(varLevel)
            Dim arrLevels As Object = New Object() {eLicenseLevel.eLowEnd, eLicenseLevel.eHighEnd, eLicenseLevel.eDeveloper, eLicenseLevel.eMaster, eLicenseLevel.eExpressUnRegistered, eLicenseLevel.eExpressRegistered, eLicenseLevel.ePastelLowEnd, eLicenseLevel.ePastelHighEnd, eLicenseLevel.eTrial}
            If IsIn(arrLevels, varLevel) Then
                GetLicenseType = CInt(varLevel)
            Else
                GetLicenseType = eLicenseLevel.eLowEnd
            End If
        ElseIf Trim(varSerial) = "DEMO" And varCompany = "EXPRESS" Then
            ' A literal demo serial paired with a literal company name gives the unregistered
            ' express level without any registration check.
            GetLicenseType = eLicenseLevel.eExpressUnRegistered
        ElseIf IsCalvefenVisionBIProduct() Then
            ' The product checks run in this order and each delegates to its own level function;
            ' one of them also copies a registered company name into the CompanyName session value
            ' when that name is non-empty.
            GetLicenseType = GetCalvefenLicenseLevel()
        ElseIf IsEvdaviaAuditorProduct() Then
            GetLicenseType = GetBIEngineLicenseLevel()
        ElseIf IsVIPBIProduct() Then
            GetLicenseType = GetVIPLicenseLevel()
            If GSesh("VIPRegisteredCompanyName") > "" Then
                GSesh("CompanyName") = GSesh("VIPRegisteredCompanyName")
            End If
        ElseIf IsAllarixBI() Then
            ' Both this branch and the next one use the same level function, passing ThrowErrors
            ' through, so that function decides whether failures raise or return.
            GetLicenseType = GetSageLicenseLevel(ThrowErrors)
        ElseIf IsBICore() And Not blnUsesOwnLicensing Then
            ' Reached only in BICore when the integrator does not use its own licensing.
            GetLicenseType = GetSageLicenseLevel(ThrowErrors)
        ElseIf (Trim(varSerial) = "PARTNER" And varCompany = "PASTEL") Or
               (Trim(varSerial) = "PARTNER2007" And varCompany = "PASTEL") Or
               (Trim(varSerial) = "PARTNER2009" And varCompany = "PASTEL") Or
               (Trim(varSerial) = "XPRESS2007" And varCompany = "PASTEL") Or
               (Trim(varSerial) = "XPRESS2009" And varCompany = "PASTEL") Or
               (Trim(varSerial) = "PAYROLL" And varCompany = "PASTEL") Or
               IsPastelAuditorBIProduct() Or
               IsPastel2009BIProduct() Or
               IsPastelXpress2009BIProduct() Or
               IsPastelV11BIProduct() Or
               IsPastelXpressV11BIProduct() Then

            ' Chooses the registration-check object for the matched serial or product; every
            ' branch except the payroll serial calls the same factory with True.
            If IsPastelV11BIProduct() Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf IsPastelXpressV11BIProduct() Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf Trim(varSerial) = "PARTNER" Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf Trim(varSerial) = "PARTNER2007" Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf Trim(varSerial) = "PARTNER2009" Or IsPastel2009BIProduct() Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf Trim(varSerial) = "PAYROLL" Then
                objRegCheck = GetPayrollRegCheckObject()
            ElseIf Trim(varSerial) = "XPRESS2007" Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf Trim(varSerial) = "XPRESS2009" Or IsPastelXpress2009BIProduct() Then
                objRegCheck = GetPastelRegCheckObject(True)
            ElseIf IsPastelAuditorBIProduct() Then
                objRegCheck = GetPastelRegCheckObject(True)
            End If

            ' Copies the registration object's server, base serial and server mode details into
            ' session values; CompanyName is set from BaseSerialNo.
            GSesh("PastelServerID") = WrapPath(objRegCheck.ServerID)
            GSesh("PastelBaseSerialNo") = objRegCheck.BaseSerialNo
            GSesh("CompanyName") = objRegCheck.BaseSerialNo
            ' A blank mode is mapped to 0 before CInt, so an empty value cannot fail the integer
            ' conversion.
            GSesh("PervasiveModeReg") = CInt(MapBlank(objRegCheck.PervasiveMode, 0))
            GSesh("PervasiveServerReg") = objRegCheck.PervasiveServer

            ' For the auditor product, the demo and registered flags are read with errors
            ' suppressed; on failure both flags are forced to False and the named error is raised
            ' with the original description as its argument.
            If IsPastelAuditorBIProduct() Then
                On Error Resume Next
                GSesh("PastelAuditorInDemoPeriod") = objRegCheck.PastelAuditorInDemoPeriod
                GSesh("PastelAuditorRegistered") = objRegCheck.PastelAuditorRegistered
                If Err.Number <> 0 Then
                    strError = Err.Description
                    On Error GoTo 0
                    GSesh("PastelAuditorInDemoPeriod") = False
                    GSesh("PastelAuditorRegistered") = False
                    GLOB.AXLentAdmin.Errors("ERROR_CHECKING_AUDITOR_REGISTRATION").RaiseMe(New Object() {strError})
                End If
                On Error GoTo 0
                ' Either flag gives the advanced level; TimeBombDaysLeft set to -1 marks that no
                ' trial countdown applies.
                If GSesh("PastelAuditorInDemoPeriod") Or GSesh("PastelAuditorRegistered") Then
                    GetLicenseType = eLicenseLevel.ePastelHighEnd
                    objRegCheck = Nothing
                    GSesh("TimeBombDaysLeft") = -1
                End If
            ElseIf objRegCheck.CheckReportGeniusAdvRegistration Then
                ' The advanced registration is checked before the standard one, so a site holding
                ' both gets the advanced level.
                GetLicenseType = eLicenseLevel.ePastelHighEnd
                objRegCheck = Nothing
                GSesh("TimeBombDaysLeft") = -1
            ElseIf objRegCheck.CheckReportGeniusRegistration Then
                GetLicenseType = eLicenseLevel.ePastelLowEnd
                objRegCheck = Nothing
                GSesh("TimeBombDaysLeft") = -1
            Else
                ' With no registration, the remaining trial days are computed for the standard
                ' level and stored in the session for later checks.
                GSesh("TimeBombDaysLeft") = Timebomb(eLicenseLevel.ePastelLowEnd, False, "", False, -1)
                ' Zero or fewer days means the trial is over; the error raised depends on the
                ' bypass flag, then on running under a terminal server, and otherwise reports the
                ' product as unlicensed.
                If GSesh("TimeBombDaysLeft") <= 0 Then
                    objRegCheck = Nothing
                    ' With ThrowErrors False each expired case returns eHighEnd instead of
                    ' raising, so callers that pass False never receive an exception from this
                    ' branch.
                    If GSesh("BypassTrial") Then
                        If ThrowErrors Then
                            GLOB.AXLentAdmin.Errors("TRIAL_PERIOD_BYPASSED").RaiseMe()
                        Else
                            GetLicenseType = eLicenseLevel.eHighEnd
                        End If
                    ElseIf IsThisTerminalServer() Then
                        If ThrowErrors Then
                            GLOB.AXLentAdmin.Errors("TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER").RaiseMe()
                        Else
                            GetLicenseType = eLicenseLevel.eHighEnd
                        End If
                    Else
                        If ThrowErrors Then
                            GLOB.AXLentAdmin.Errors("PRODUCT_NOT_LICENSED_FOR_PASTEL_PARTNER").RaiseMe()
                        Else
                            GetLicenseType = eLicenseLevel.eHighEnd
                        End If
                    End If
                Else
                    ' Days remaining set the global trial flag and give the standard level.
                    gblnTrialPeriodActive = True
                    GetLicenseType = eLicenseLevel.ePastelLowEnd
                End If
            End If

        ElseIf Trim(varSerial) = "TRIAL" And varCompany = "TRIAL" Then

            ' In free-licence mode a version probe against the auto-connect database runs at most
            ' once per session, guarded by the session flag that records whether the test was
            ' performed.
            If GSesh("RaltazaFreeLicenseMode") Then
                If GSesh("IsRaltaza55TestPerformed") = False Then
                    ' The probe needs an auto-connect catalog; without one the result session
                    ' value is left as it was, and no free licence follows unless it was already
                    ' true.
                    If GSesh("@AUTO_CONN_CATALOG@") > "" Then
                        If IsPervasiveAutoConnect() Then
                            ' TestConnection fills the server, catalog, user and password
                            ' placeholders in the connection template and runs the probe, which
                            ' returns 1 when the GL program version starts with one of the listed
                            ' prefixes; the result lands in the session key passed as its name.
                            TestConnection("Driver={Pervasive ODBC Client Interface};ServerName=%SERVER%;DBQ=%CAT%;Uid=%UID%;Pwd=%PWD%;", GSesh("@AUTO_CONN_SERVER@"), GSesh("@AUTO_CONN_CATALOG@"), GSesh("@AUTO_CONN_USER@"), GSesh("@AUTO_CONN_PASSWORD@"), "IsRaltaza55", "SELECT TOP 1 IF(PGMVER LIKE '60%', 1, 0) + IF(PGMVER LIKE '56%', 1, 0) + IF(PGMVER LIKE '55%', 1, 0) + IF(PGMVER LIKE '54%', 1, 0) FROM CSAPP WHERE SELECTOR = 'GL'")
                        Else
                            TestConnection("Driver={SQL Server};Server=%SERVER%;Database=%CAT%;Uid=%UID%;Pwd=%PWD%;", GSesh("@AUTO_CONN_SERVER@"), GSesh("@AUTO_CONN_CATALOG@"), GSesh("@AUTO_CONN_USER@"), GSesh("@AUTO_CONN_PASSWORD@"), "IsRaltaza55", "SELECT TOP 1 CASE WHEN PGMVER LIKE '60%' THEN 1 WHEN PGMVER LIKE '56%' THEN 1 WHEN PGMVER LIKE '55%' THEN 1 WHEN PGMVER LIKE '54%' THEN 1 ELSE 0 END  FROM CSAPP WHERE SELECTOR = 'GL'")
                        End If
                    End If
                End If
                ' A free licence needs both a positive probe result and a licence file found in
                ' the configured licence folder.
                If GSesh("IsRaltaza55") Then
                    If DoesRaltazaLicenseFileExist(GSesh("RALTAZA_LICENSE_FOLDER")) Then
                        blnFreeLicense = True
                    End If
                End If
            End If

            ' Without a free licence the trial countdown is computed at the trial level and stored
            ' in the session.
            If Not blnFreeLicense Then
                GSesh("TimeBombDaysLeft") = Timebomb(eLicenseLevel.eTrial, False, "", False, -1)
                If GSesh("TimeBombDaysLeft") <= 0 Then
                    ' Expiry is enforced only outside the client snap-in, serialise and admin
                    ' launch modes; those three modes still receive the trial level and the trial
                    ' flag even after the countdown ends.
                    If Not (eLaunchMode = eRunMode.eClientSnapIn) And Not (eLaunchMode = eRunMode.eSerialise) And Not (eLaunchMode = eRunMode.eAdmin) Then
                        If GSesh("BypassTrial") Then
                            If ThrowErrors Then
                                GLOB.AXLentAdmin.Errors("TRIAL_PERIOD_BYPASSED").RaiseMe()
                            Else
                                GetLicenseType = eLicenseLevel.eHighEnd
                            End If
                        ElseIf IsThisTerminalServer() Then
                            If ThrowErrors Then
                                GLOB.AXLentAdmin.Errors("TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER").RaiseMe()
                            Else
                                GetLicenseType = eLicenseLevel.eHighEnd
                            End If
                        Else
                            If ThrowErrors Then
                                GLOB.AXLentAdmin.Errors("TRIAL_PERIOD_EXPIRED").RaiseMe()
                            Else
                                GetLicenseType = eLicenseLevel.eHighEnd
                            End If
                        End If
                    Else
                        ' This is the expired-countdown path for the exempt launch modes, which
                        ' keep trial access.
                        gblnTrialPeriodActive = True
                        GetLicenseType = eLicenseLevel.eTrial
                    End If
                Else
                    ' Days remaining give the trial level and set the global trial flag.
                    gblnTrialPeriodActive = True
                    GetLicenseType = eLicenseLevel.eTrial
                End If
            ElseIf blnFreeLicense Then
                ' The free licence gives the high-end level and sets the global free-licence flag,
                ' which marks limited-functionality mode.
                GetLicenseType = eLicenseLevel.eHighEnd
                gblnInFreeLicenseTrialMode = True
                ' Only the client launch mode queues a launch popup text and a link in the session
                ' for display elsewhere.
                If eLaunchMode = eRunMode.eClient Then
                    GSesh("LaunchPopupMessage") = "You are running Evdavia in limited functionality mode." & vbNewLine & vbNewLine &
                        "For more information on enhanced Evdavia functionality as well as Web reporting, OLAP analysis, additional licenses, additional reports and training offerings, please contact your Raltaza Business Partner." & vbNewLine & vbNewLine &
                        "Alternatively, click on the Yes button below to find out more about the full range of Evdavia Business Intelligence products for Raltaza or click No to continue."""
                    GSesh("LaunchPopupURLOpen") = "http://www.bivendor.example/article.asp?CODE=RALTAZA_LIC_EQUIRE"
                End If
            End If

        ElseIf Trim(varSerial) = "EVOLUTION" And varCompany = "PASTEL" Then
            ' The two remaining serial and company pairs both take the company name from the
            ' registration helper and the level from the same level function.
            GSesh("CompanyName") = GetEvoBICRegCoClean()
            GetLicenseType = GetEvolutionLicenseLevel()
        ElseIf Trim(varSerial) = "EVOLUTIONPAYROLL" And varCompany = "PASTEL" Then
            GSesh("CompanyName") = GetEvoBICRegCoClean()
            GetLicenseType = GetEvolutionLicenseLevel()
        Else
            ' Any serial and company combination not matched above, including a numeric level
            ' already handled earlier, ends here with the high-end level.
            GetLicenseType = eLicenseLevel.eHighEnd
        End If

    End Function

    ''' <summary>
    ''' Maps a level to its display text with Switch; eTrialPeriod equals eTrial, so it shares the
    ''' trial text, and a value matching no case makes Switch return Nothing.
    ''' </summary>
    Public Function GetLicenseTypeDesc(Level As eLicenseLevel)
        GetLicenseTypeDesc = Switch(Level = eLicenseLevel.eMaster, "Master License",
                                    Level = eLicenseLevel.eHighEnd, "Enterprise Edition License",
                                    Level = eLicenseLevel.eLowEnd, "Standard Edition License",
                                    Level = eLicenseLevel.eDeveloper, "Solution Developer License",
                                    Level = eLicenseLevel.eExpressUnRegistered, "Express (Unregistered)",
                                    Level = eLicenseLevel.eExpressRegistered, "Express",
                                    Level = eLicenseLevel.ePastelLowEnd, "Pastel Business Intelligence Centre Standard Edition",
                                    Level = eLicenseLevel.ePastelHighEnd, "Pastel Business Intelligence Centre Advanced Edition",
                                    Level = eLicenseLevel.eTrial, "Enterprise Edition Trial License")
    End Function

    ''' <summary>
    ''' The company name comes from the company table unless BICore runs under the integrator's own
    ''' licensing, in which case the integrator's registered name is used; a null table value
    ''' becomes "".
    ''' </summary>
    Public Function GetCompanyName() As String
        Dim objVal As Object
        If IsBICore() Then
            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                objVal = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
            Else
                objVal = GIntegrator.Licensing.RegisteredCompanyName
            End If
        Else
            objVal = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
        End If
        GetCompanyName = objVal
    End Function

    ''' <summary>
    ''' Returns -1 when the OEM feature is unsupported or the stored id is null, so callers can
    ''' treat -1 as no OEM solution.
    ''' </summary>
    Public Function GetOEMSolutionID() As Integer
        'Version 6.2.0.13
        Dim objVal As Object

        If FeatureSupported(FeatureSet.eOEMSystemMode) Then
            objVal = MapNull(GData.GetDataValue("SELECT oem_system_id FROM [master];"), -1)
        Else
            objVal = -1
        End If
        GetOEMSolutionID = objVal
    End Function

    Public Function IsCompanyCreated() As Boolean
        ' Get a count of the number of companies that have been created. Return a non zero count to trigger this test
        ' Version 5.1.13
        Dim varVal As Integer
        ' A null count is mapped to 0, so an empty result reads as no company created.
        varVal = MapNull(GData.GetDataValue("SELECT COUNT(*) FROM company;"), CInt(0))
        IsCompanyCreated = If(varVal > 0, True, False)

    End Function

    ''' <summary>
    ''' Decides OLAP licensing through nested checks: feature support first, then BICore integrator
    ''' settings, or for other builds the product check, trial build, a cached session flag and
    ''' finally the company licence count. Any count above zero means licensed.
    ''' </summary>
    Public Function IsOLAPModuleLicensed() As Boolean
        Dim objlicVal As Object
        Dim LicVal As Integer
        If FeatureSupported(FeatureSet.eDonglePasswords) Then

            ' In BICore the integrator's OLAP support gates everything; when it is off the module
            ' is unlicensed whatever the company table says.
            If IsBICore() Then
                If GIntegrator.FeatureSupport.OLAP Then
                    If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                        objlicVal = MapNull(GData.GetDataValue("SELECT MAX(olap_licenses) FROM company;"), CInt(0))
                        LicVal = objlicVal
                    Else
                        ' CInt of a Boolean gives -1 for True, so Math.Abs turns a licensed flag
                        ' into 1 and an unlicensed one into 0.
                        LicVal = Math.Abs(CInt(GIntegrator.Licensing.OLAPManagerLicensed))
                    End If
                Else
                    LicVal = 0
                End If
            Else
                If IsAllarixBI() Then
                    LicVal = 1
                Else
                    ' Trial builds are treated as licensed for OLAP here.
                    If gblnTrialVer Then
                        LicVal = 1
                    Else
                        ' A True cached session flag skips the database read; only the False path
                        ' queries olap_licenses.
                        If GSesh("EvoOLAPRegistered") = True Then ' This variable caches the results
                            LicVal = 1
                        Else
                            ' Unlike the BICore path, this reads olap_licenses without MAX, so the
                            ' value comes from whatever row GetDataValue returns.
                            objlicVal = MapNull(GData.GetDataValue("SELECT olap_licenses FROM company;"), CInt(0))
                            LicVal = objlicVal
                        End If
                    End If
                End If
            End If

        Else
            LicVal = 0
        End If

        IsOLAPModuleLicensed = If(LicVal > 0, True, False)

    End Function

    Public Function IsAdminToolLicensed() As Boolean
        ' care we use the meximum license value, so that one user who
        ' is a standard user will have access to standard features, and another 
        ' user who is designer will have access to designer features.
        Dim objlicVal As Object
        ' With no company rows MAX yields null, which maps to 0 and so reports the admin tool as
        ' unlicensed.
        objlicVal = MapNull(GData.GetDataValue("SELECT MAX(std_licenses) FROM company;"), CInt(0))
        Dim LicVal As Integer
        LicVal = objlicVal
        IsAdminToolLicensed = If(LicVal > 0, True, False)
    End Function

    ''' <summary>
    ''' Decides web licensing from the trial build, a cached session flag, then either the
    ''' integrator's request-server flag or the company web_licenses count. Unlike the other module
    ''' checks, any non-zero count, including a negative one, counts as licensed here.
    ''' </summary>
    Public Function IsWebModuleLicensed() As Boolean
        Dim objlicVal As Object
        Dim LicVal As Integer
        If FeatureSupported(FeatureSet.eDonglePasswords) Then
            If gblnTrialVer Then
                LicVal = 1
            Else

                ' A True cached flag short-circuits all other checks, including the BICore and
                ' company table reads.
                If GSesh("RequestServerRegistered") = True Then  ' This variable caches the results, yes all of the reading, it i set elsewhere, i.e. at login
                    LicVal = 1
                Else
                    If IsBICore() Then
                        If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                            objlicVal = MapNull(GData.GetDataValue("SELECT web_licenses FROM company;"), CInt(0))
                            LicVal = objlicVal
                        Else
                            ' Under integrator licensing the request-server flag alone decides,
                            ' mapped to 1 or 0.
                            If GIntegrator.Licensing.RequestServerLicensed Then
                                LicVal = 1
                            Else
                                LicVal = 0
                            End If
                        End If
                    Else
                        objlicVal = MapNull(GData.GetDataValue("SELECT web_licenses FROM company;"), CInt(0))
                        LicVal = objlicVal
                    End If
                End If
            End If
        Else
            LicVal = 0
        End If

        IsWebModuleLicensed = If(LicVal = 0, False, True)

    End Function

    ''' <summary>
    ''' Decides ETL licensing; the auditor product is always licensed before any other check runs,
    ''' and the remaining checks mirror the OLAP routine.
    ''' </summary>
    Public Function IsETLModuleLicensed() As Boolean

        'Version 5.2.59
        If IsEvdaviaAuditorProduct() Then
            Return True
        End If

        Dim objlicVal As Object
        Dim LicVal As Integer
        If FeatureSupported(FeatureSet.eETL) Then


            If IsBICore() Then
                If GIntegrator.FeatureSupport.ETL Then
                    If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                        objlicVal = MapNull(GData.GetDataValue("SELECT MAX(etl_licenses) FROM company;"), CInt(0))
                        LicVal = objlicVal
                    Else
                        ' Same Boolean-to-count conversion as OLAP: a True flag becomes CInt -1,
                        ' and Math.Abs makes it 1.
                        LicVal = Math.Abs(CInt(GIntegrator.Licensing.ETLManagerLicensed))
                    End If
                Else
                    LicVal = 0
                End If
            Else
                ' Outside BICore a trial build is unlicensed for ETL, the opposite of the OLAP and
                ' web checks.
                If gblnTrialVer Then
                    LicVal = 0
                Else
                    objlicVal = MapNull(GData.GetDataValue("SELECT etl_licenses FROM company;"), CInt(0))
                    LicVal = objlicVal
                End If
            End If
        Else
            LicVal = 0
        End If
        IsETLModuleLicensed = If(LicVal > 0, True, False)
    End Function


    ''' <summary>
    ''' SAAS is licensed only when the feature is supported, the build is not a trial and the
    ''' company saas_licenses count is above zero.
    ''' </summary>
    Public Function IsSAASModuleLicensed() As Boolean
        Dim objlicVal As Object
        Dim LicVal As Integer
        If FeatureSupported(FeatureSet.eSAAS) Then
            If gblnTrialVer Then
                LicVal = 0
            Else
                objlicVal = MapNull(GData.GetDataValue("SELECT saas_licenses FROM company;"), CInt(0))
                LicVal = objlicVal
            End If
        Else
            LicVal = 0
        End If
        IsSAASModuleLicensed = If(LicVal > 0, True, False)
    End Function

    ''' <summary>
    ''' Decides generator licensing; in BICore the integrator's own-licensing setting chooses
    ''' between the company genie_licenses count and the integrator's workstation flag.
    ''' </summary>
    Public Function IsGENIEModuleLicensed() As Boolean
        Dim objlicVal As Object
        Dim LicVal As Integer
        If IsBICore() Then
            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                ' When the feature is unsupported in this branch, LicVal keeps its default of 0,
                ' so the result is unlicensed.
                If FeatureSupported(FeatureSet.eGenie) Then
                    If gblnTrialVer Then
                        LicVal = 0
                    Else
                        objlicVal = MapNull(GData.GetDataValue("SELECT genie_licenses FROM company;"), CInt(0))
                        LicVal = objlicVal
                    End If
                End If
            Else
                If GIntegrator.Licensing.GeneratorLicensedForWorkstation Then
                    LicVal = 1
                End If
            End If
        Else
            If FeatureSupported(FeatureSet.eGenie) Then
                ' Outside BICore a trial build is licensed for the generator, while inside BICore
                ' with own licensing a trial build is not.
                If gblnTrialVer Then
                    LicVal = 1
                Else
                    objlicVal = MapNull(GData.GetDataValue("SELECT genie_licenses FROM company;"), CInt(0))
                    LicVal = objlicVal
                End If
            Else
                LicVal = 0
            End If
        End If

        IsGENIEModuleLicensed = If(LicVal > 0, True, False)
    End Function

    ''' <summary>
    ''' Counts the column entities of one report; the count is converted to Integer on return.
    ''' </summary>
    Public Function GetRepColumnCount(RepID As Integer) As Integer
        Dim varRet As Object
        Dim strSQLString As String

        strSQLString = "SELECT COUNT(*) FROM report_entity " & vbNewLine &
                        "WHERE report_id = " & RepID & vbNewLine &
                        "AND report_entity_type_id = " & eRptEntityTypes.eRptEntity_Column & ";"

        varRet = GData.GetDataValue(strSQLString)

        GetRepColumnCount = varRet


    End Function

    ''' <summary>
    ''' Returns the column count of each report in a union, one query per report, in a zero-based
    ''' array sized by UBound; {4, 9} gives {columns of report 4, columns of report 9}.
    ''' </summary>
    Public Function GetUnionRepColumnCountArray(RepIDs) As Object

        Dim arrColCount
        ReDim arrColCount(UBound(RepIDs))

        Dim i As Integer
        For i = LBound(RepIDs) To UBound(RepIDs)
            arrColCount(i) = GetRepColumnCount(RepIDs(i))
        Next

        GetUnionRepColumnCountArray = arrColCount

    End Function

    ''' <summary>
    ''' Returns the ids, or with ReturnDescs the names, of the container's expressions whose
    ''' use_filter is non-zero, flattened from the two-dimensional data array to one dimension.
    ''' </summary>
    Public Function GetContainerExpressions(ContainerID As Integer, Optional ReturnDescs As Boolean = False) As Object
        Dim strSQL As String
        If ReturnDescs Then
            strSQL = "SELECT name " & vbNewLine
        Else
            strSQL = "SELECT id " & vbNewLine
        End If
        strSQL = strSQL & "FROM expression WHERE use_filter <> 0 AND container_id = " & ContainerID
        GetContainerExpressions = Array2DTo1D(GData.GetDataArray(strSQL))
    End Function


    ''' <summary>
    ''' Returns a data array of reports ordered by name; with a folder id only reports that are
    ''' members of that group in group_detail are included, and FieldNames must use the rp alias.
    ''' </summary>
    Public Function GetReports(Optional ByVal FolderID As Integer = -1, Optional ByVal FieldNames As String = "") As Object

        ' With no field list given, the id and name columns are returned.
        If FieldNames = "" Then FieldNames = "rp.ID , rp.Name"

        Dim strSQL As String
        strSQL = "SELECT " & FieldNames & " " & vbNewLine &
                  "FROM report rp "

        If Not FolderID = -1 Then
            strSQL = strSQL & "INNER JOIN group_detail gd " & vbNewLine &
                               "ON rp.id = gd.member_id " & vbNewLine &
                               "WHERE gd.group_id = " & FolderID & vbNewLine
        End If

        ' The leading space keeps ORDER BY separate from "report rp" when no folder join was
        ' added.
        strSQL = strSQL & " ORDER BY rp.name"

        Dim arrDataGridData
        arrDataGridData = GData.GetDataArray(strSQL)


        GetReports = arrDataGridData

    End Function


    ''' <summary>
    ''' Returns the live recordset of all requests, or of one request when RequestID is not -1,
    ''' ordered by id; the caller must close it.
    ''' </summary>
    Public Function GetRequest(Optional ByVal RequestID As Integer = -1) As Recordset

        Dim strSQL As String
        strSQL = "SELECT * " & vbNewLine &
                  "FROM request "

        If Not RequestID = -1 Then
            strSQL = strSQL & "WHERE id = " & RequestID & vbNewLine
        End If

        strSQL = strSQL & " ORDER BY id"

        Dim rstData As Recordset
        rstData = GData.GetDataRecordset(strSQL)


        GetRequest = rstData

    End Function

#End Region



    ''' <summary>
    ''' Numeric group codes for report entities; GetSubQueryMemberShipCount compares
    ''' report_entity_type_id against members of this enum, so the numbers here must match the
    ''' stored type ids.
    ''' </summary>
    Public Enum enumRptEntityGroups
        eSourceContainer = 1
        eDisplay = 2
        eFilter = 3
        eParameter = 4
        eSort = 5
        eOutputTo = 6
        eAggFilter = 7
        eAggParameter = 8
        eUnionChildReport = 9
        eCubeColDimension = 10
        eCubeRowDimension = 11
        eCubeMeasure = 12
        eCubeDefDimension = 13
        eCubeDefMeasure = 14
        eCubeDefLevel = 15
        eCubePageDimension = 16
    End Enum


    ''' <summary>
    ''' Kinds of metadata object; GetMetaDataEntityName maps each kind to its table, with the Admin
    ''' kinds sharing the tables of their plain counterparts and Root and AdminRoot having no table.
    ''' </summary>
    Public Enum eMetaDataObjectType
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
    ''' Members without explicit values take 0 to 8 in declaration order; the numeric level read
    ''' from a serial suffix is compared against these numbers, so reordering members changes how
    ''' stored serials are read.
    ''' </summary>
    Public Enum eLicenseLevel
        eMaster
        eHighEnd
        eLowEnd
        eDeveloper
        eExpressUnRegistered
        eExpressRegistered
        ePastelLowEnd
        ePastelHighEnd
        eTrial
        ''' <summary>
        ''' eTrialPeriod is only another name for eTrial and has the same value.
        ''' </summary>
        eTrialPeriod = eTrial

    End Enum

    ''' <summary>
    ''' Switch returns the table name for each kind; Root and AdminRoot match no case, so Switch
    ''' returns Nothing for them.
    ''' </summary>
    Public Function GetMetaDataEntityName(ObjType As eMetaDataObjectType)
        GetMetaDataEntityName = Switch(ObjType = eMetaDataObjectType.ConnectionType, "connection_type", ObjType = eMetaDataObjectType.Connection, "connection_info", ObjType = eMetaDataObjectType.Container, "container", ObjType = eMetaDataObjectType.Expression, "expression", ObjType = eMetaDataObjectType.Folder, "groups", ObjType = eMetaDataObjectType.Report, "report", ObjType = eMetaDataObjectType.ReportEntity, "report_entity", ObjType = eMetaDataObjectType.AdminConnection, "connection_info", ObjType = eMetaDataObjectType.AdminContainer, "container", ObjType = eMetaDataObjectType.AdminConnType, "connection_type")
    End Function


    ''' <summary>
    ''' These four wrappers pass a fixed table name to GetEntityName, so each inherits its
    ''' empty-string result for a missing row.
    ''' </summary>
    Public Function GetRoleName(ID As Integer)

        GetRoleName = GetEntityName("role", ID)

    End Function

    Public Function GetLoginName(ID As Integer)

        GetLoginName = GetEntityName("accesor", ID)

    End Function

    Public Function GetOCDName(ID As Integer)

        GetOCDName = GetEntityName("acl", ID)

    End Function


    Public Function GetFCDName(ID As Integer)

        GetFCDName = GetEntityName("fcl", ID)

    End Function

    ''' <summary>
    ''' Deletes every instance row recorded for the report in one ExecTransaction call.
    ''' </summary>
    Public Sub PurgeInstanceHistory(ReportID As Integer)

        Dim sSQLSTRING As String

        sSQLSTRING = "DELETE FROM instance WHERE report_id = " & ReportID

        GData.ExecTransaction(sSQLSTRING)


    End Sub


    ''' <summary>
    ''' Returns DBNull when no login row exists, otherwise a two-element array {name, pswd}; callers
    ''' must test for DBNull before indexing.
    ''' </summary>
    Public Function GetLoginDetails(LoginID As Integer)

        Dim strSQL As String
        Dim rstData As Recordset
        Dim arrData As Object
        arrData = DBNull.Value

        strSQL = "SELECT * FROM accesor WHERE id = " & LoginID
        rstData = GData.GetDataRecordset(strSQL)

        With rstData
            If Not (.EOF And .BOF) Then
                ReDim arrData(1)
                arrData(0) = .Fields("name").Value
                arrData(1) = .Fields("pswd").Value
            End If
            ' The recordset is closed on both paths, so nothing from this routine stays open.
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
        End With

        rstData = Nothing
        GetLoginDetails = arrData

    End Function


    ''' <summary>
    ''' Looks up an unbarred login id by name and, depending on login mode, password, type and
    ''' tenant; quotes in names and passwords are doubled before they enter the SQL. Returns 0 when
    ''' nothing matches.
    ''' </summary>
    Public Function GetLoginID(ByVal Name As String, Optional ByVal Pswd As String = "", Optional ByVal LoginType As eIxmerixWSLoginModes = -1, Optional ByVal TenantID As Integer = -1) As Integer

        Dim varRet As Object

        Dim strSQLString As String
        Dim strSQLSelect As String
        Dim strSQLFrom As String
        Dim strSQLWhere As String

        ' The eAPP mode always adds the password and type conditions, so an empty password there
        ' must match an empty stored password.
        If LoginType = eIxmerixWSLoginModes.eAPP Then
            strSQLSelect = "SELECT [accesor].id "
            strSQLFrom = "FROM [accesor] "
            strSQLWhere = "WHERE name = '" & Replace(Name, "'", "''") & "' " &
                " AND Pswd = '" & Replace(Pswd, "'", "''") & "'" &
                " AND type_id = " & LoginType &
                " AND barred = 0 "
        Else
            strSQLSelect = "SELECT [accesor].id "
            strSQLFrom = "FROM [accesor] "

            ' Other modes add the password condition only when a password is given and the type
            ' condition only when the type is not -1, so a name-only call matches any unbarred
            ' login with that name.
            strSQLWhere = "WHERE name = '" & Replace(Name, "'", "''") & "' " &
                IIf(Pswd > "", " AND Pswd = '" & Replace(Pswd, "'", "''") & "'", "") &
                IIf(Not LoginType = -1, " AND type_id = " & LoginType, "") &
                " AND barred = 0 "
        End If

        ' A tenant id adds a join to tenant_accesors and restricts the match to logins linked to
        ' that tenant.
        If Not TenantID = -1 Then
            strSQLFrom = strSQLFrom & " INNER JOIN [tenant_accesors] ON [accesor].id = [tenant_accesors].accesor_id "
            strSQLWhere = strSQLWhere & " AND tenant_id = " & TenantID
        End If


        strSQLString = strSQLSelect & strSQLFrom & strSQLWhere

        varRet = GData.GetDataValue(strSQLString)
        ' A missing row gives Nothing or DBNull, both mapped to 0, so 0 means no valid login.
        If IsNothing(varRet) Or IsDBNull(varRet) Then Return 0

        GetLoginID = varRet

    End Function

    ''' <summary>
    ''' Reads the login id from a seed row matching report, parent process and workstation name
    ''' written no more than MaxAgeSeconds ago; with DestroySeed the row is deleted after reading,
    ''' so the seed can be used once. Returns 0 when no seed matches.
    ''' </summary>
    Public Function GetLoginIDSeed(ByVal WSName As String, ByVal ParentProcID As Integer, ByVal ReportID As Integer, ByVal MaxAgeSeconds As Integer, ByVal DestroySeed As Boolean) As Integer

        Dim strSQLString As String
        Dim strDateTime As String

        ' Vsn 3.0.0.0
        strDateTime = Now.ToString("dd-MMM-yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture)


        ' The current time is written with the invariant culture and a fixed day, abbreviated
        ' month, year and 24-hour time pattern, so the literal is the same on any locale;
        ' DATEDIFF('s', ...) then gives the seed's age in seconds.
        strSQLString = "SELECT id,accesor_id FROM lseed WHERE " & vbNewLine &
                        " run_obj_id = " & ReportID & " AND " & vbNewLine &
                        " parent_proc_id = " & ParentProcID & " AND " & vbNewLine &
                        " ws_name = '" & Replace(WSName, "'", "''") & "' AND " & vbNewLine &
                        " DATEDIFF('s',ws_time,'" & strDateTime & "') <= " & MaxAgeSeconds


        ' An updateable recordset is needed so the matched row can be deleted through it below.
        Dim rst As Recordset = GData.GetUpdateableRecordset(strSQLString, "")

        With rst
            If .EOF And .BOF Then
                GetLoginIDSeed = 0
            Else
                GetLoginIDSeed = .Fields("accesor_id").Value
                ' Only the current, first matching row is deleted; any other matching seeds
                ' remain.
                If DestroySeed Then
                    .Delete(AffectEnum.adAffectCurrent)
                    .Update()
                End If
            End If
        End With

        If (rst.State = ADODB.ObjectStateEnum.adStateOpen) Then
            rst.Close()
        End If
        rst = Nothing

    End Function

    Public Function GetRoleMemberShipCount(ByRef LoginID As Integer) As Integer
        Dim varRet As Object
        Dim strSQLString As String

        strSQLString = "SELECT COUNT(*) FROM role_assign WHERE accesor_id = " & LoginID
        varRet = GData.GetDataValue(strSQLString)
        GetRoleMemberShipCount = varRet
    End Function

    ''' <summary>
    ''' Counts how many union reports reference this report as an unioned child; a non-zero count
    ''' means the report is in use by a union.
    ''' </summary>
    Public Function GetUnionRepMemberShipCount(ReportID As Integer) As Integer
        Dim varRet As Object
        Dim strSQLString As String

        strSQLString = "SELECT COUNT(*) FROM report_entity WHERE entity_id = " & ReportID & " AND report_entity_type_id = " & eRptEntityTypes.eRptEntity_UnionedReport
        varRet = GData.GetDataValue(strSQLString)
        GetUnionRepMemberShipCount = varRet
    End Function

    ''' <summary>
    ''' Counts filter, parameter and aggregate filter or parameter entities that use a subquery or
    ''' parallel-query operator against this report, meaning how many other reports reference it as
    ''' a subquery.
    ''' </summary>
    Public Function GetSubQueryMemberShipCount(ReportID As Integer) As Integer
        Dim varRet As Object
        Dim strSQLString As String
        ' The comparator column is compared as text, so the report id is quoted; both id lists are
        ' joined with commas for the IN clauses.
        strSQLString = "SELECT COUNT(*) FROM report_entity " &
                       "WHERE comparator = '" & ReportID & "' AND report_entity_type_id IN (" & Array1DToString(New Object() {enumRptEntityGroups.eFilter,
                                                                                                                          enumRptEntityGroups.eParameter,
                                                                                                                          enumRptEntityGroups.eAggFilter,
                                                                                                                          enumRptEntityGroups.eAggParameter}, ",", False, False) & ") " &
                       " AND operator_id IN (" & Array1DToString(New Object() {CXLentOperator.eOperators.eInSubQuery,
                                                CXLentOperator.eOperators.eNotInSubQuery,
                                                CXLentOperator.eOperators.eInParallelQuery,
                                                CXLentOperator.eOperators.eNotInParallelQuery}, ",", False, False) & ")"

        varRet = GData.GetDataValue(strSQLString)
        GetSubQueryMemberShipCount = varRet
    End Function

    ''' <summary>
    ''' Returns the live recordset of every connection type for the caller to close.
    ''' </summary>
    Public Function GetConnectionTypes() As Recordset
        Dim strSQLString As String

        strSQLString = "SELECT * FROM connection_type"

        GetConnectionTypes = GData.GetDataRecordset(strSQLString)

    End Function

    Public Function GetConnections(Optional arrFields = Nothing)
        Dim strSQLString As String

        If IsNothing(arrFields) Then
            strSQLString = "SELECT * FROM connection_type"
        Else
            ' The field list is joined by Array1DToString into the SELECT list and read from
            ' connection_info, and the two-dimensional result is flattened to one dimension.
            strSQLString = "SELECT " & Array1DToString(arrFields) & " FROM connection_info"
        End If

        GetConnections = Array2DTo1D(GData.GetDataArray(strSQLString))

    End Function

    ''' <summary>
    ''' Lists the source codes, or with ReturnTypes the ADO type codes, of the container's
    ''' pass-through parameter expressions.
    ''' </summary>
    Public Function GetContainerSysVarList(ContainerID As Integer, Optional ReturnTypes As Boolean = False) As Object
        Dim strSQL As String
        strSQL = "SELECT " & IIf(ReturnTypes, "[adType]", "[source]") & " " & " FROM [expression] where container_id = " & ContainerID & " AND is_raw_field = " & eExpressionTypes.ePassThroughParam
        Dim arrReports
        arrReports = GData.GetDataArray(strSQL)
        ' Only an array is flattened, so a non-array result for no rows is returned as it came
        ' back.
        If IsArray(arrReports) Then arrReports = Array2DTo1D(arrReports)
        GetContainerSysVarList = arrReports
    End Function

    ''' <summary>
    ''' The metabase version is read from master only when the newest feature is supported; the
    ''' cached-expressions feature alone implies a fixed "5.0.0", and with neither the string is
    ''' left unset.
    ''' </summary>
    Public Function GetMetabaseVersion() As String

        ' This version requires the posting of both the Data and Other Update Files
        ' in all concurrent releases after version  based thereon
        Dim strMetaBaseVersion As String
        If FeatureSupported(FeatureSet.eAutoAggregationPrecisionSetting) Then
            strMetaBaseVersion = CStr(MapNull(GData.GetDataValue("SELECT MAX([metabase_version]) FROM [master];"), ""))
        ElseIf FeatureSupported(FeatureSet.eCachedExpressions) Then
            strMetaBaseVersion = "5.0.0"
        End If

        GetMetabaseVersion = strMetaBaseVersion

    End Function


    ''' <summary>
    ''' Same version read as GetMetabaseVersion, but against the configuration database and without
    ''' any feature check.
    ''' </summary>
    Public Function GetConfigMetabaseVersion() As String

        ' Usage as Soon as the Integrator is used on a Data Collection workstation
        ' Version 5.1.40 - 5.1.41

        Dim strMetaBaseVersion As String
        strMetaBaseVersion = CStr(MapNull(ConfigData.GetDataValue("SELECT MAX([metabase_version]) FROM [master];"), ""))

        GetConfigMetabaseVersion = strMetaBaseVersion

    End Function
    Public Function GetLastNewReportImportDate()
        'Function returns the value of the last time new reports were auto imported into the repository.
        'If the new reports are imported atleast once a day, then the exchange rates should be imported every day.
        Dim ReturnValue
        ' Returns the stored last auto-import time or DBNull when the feature is unsupported, so
        ' callers must handle DBNull in both cases.
        If FeatureSupported(FeatureSet.eAutoAddReportsToRepository) Then
            Dim strSQLString As String
            strSQLString = "select [last_newreport_autoimportdate] from master"
            ReturnValue = GData.GetDataValue(strSQLString)
        Else
            ReturnValue = System.DBNull.Value
        End If
        GetLastNewReportImportDate = ReturnValue
    End Function

    Public Sub SetLastNewReportImportDate()
        If FeatureSupported(FeatureSet.eAutoAddReportsToRepository) Then
            Dim strSQLString As String

            ' Non-SQL engines get the Jet Now() function and the SQL engines get getdate(); both
            ' stamp the database server's current time.
            If (GSesh("SQLSVD") = False And GSesh("SQLCESVD") = False) Then
                strSQLString = "update master set [last_newreport_autoimportdate] = Now()"
            Else
                strSQLString = "update master set [last_newreport_autoimportdate] = getdate()"
            End If

            GData.ExecTransaction(strSQLString)
        End If
    End Sub

    ''' <summary>
    ''' Applies every metabase update file in the folder whose version sorts above the current
    ''' metabase version, one by one in the order Dir returns them.
    ''' </summary>
    Public Sub AutoUpgradeMetaBase(ByVal UpdateFolder As String)

        ' Vsn 4.1.0

        Dim strCurMetaBaseVersion As String
        ' The current version is read once, so every file is compared with the version the
        ' metabase had before this run, not with versions applied during the loop.
        strCurMetaBaseVersion = GetMetabaseVersion()

        Dim strMBVersion As String
        ' The first Dir call with a pattern starts the enumeration of update files whose names
        ' begin with MB.
        strMBVersion = Dir(WrapPath(UpdateFolder) & "MB*.*.*.PUP")
        Do While strMBVersion > ""
            ' Mid takes five characters after "MB", so "MB5.2.1.PUP" gives "5.2.1"; the comparison
            ' is a string comparison, so "5.2.1" > "5.1.9" is true.
            If Mid(strMBVersion, 3, 5) > strCurMetaBaseVersion Then
                If Not UpdateMetabaseNonInteractive(WrapPath(UpdateFolder) & strMBVersion) Then
                    ' A failed update stops the whole run only when a current version exists; with
                    ' no version, the next file is still tried.
                    If strCurMetaBaseVersion > "" Then Exit Sub
                End If
            End If
            ' Dir with no argument returns the next match of the pattern from the first call, and
            ' "" when there are none left, which ends the loop.
            strMBVersion = Dir()
        Loop

    End Sub


    ''' <summary>
    ''' Returns the names from the licence table as a one-dimensional array, or the raw result when
    ''' GetDataArray did not return an array.
    ''' </summary>
    Public Function GetWorkstationNames()

        Dim strSQLString As String
        Dim varRet As Object

        strSQLString = "SELECT name FROM [licence]"

        varRet = GData.GetDataArray(strSQLString)

        If IsArray(varRet) Then varRet = Array2DTo1D(varRet)

        GetWorkstationNames = varRet

    End Function

#Region "Traps"

    ''' <summary>
    ''' Rewrites SQL that uses the MB_ table names into the current table names; the two arrays are
    ''' parallel, so the old and new names must stay the same length and aligned by index.
    ''' </summary>
    Public Function MetaDataEntitySubstitute(ByVal SQL As String)
        Dim arrTablesOLD
        Dim arrTablesNEW
        arrTablesOLD = New Object() {"MB_SEC_LOGIN", "MB_SEC_ACE", "MB_SEC_ACL", "MB_BRAND", "MB_COMPANY", "MB_DB_CONN", "MB_DB_CONN_TYPE", "MB_CONT", "MB_EXPR", "MB_SEC_FCE", "MB_SEC_FCL", "MB_FOLDER_ASSIGN", "MB_FOLDER", "MB_INST", "MB_WS_LIC", "MB_LSEED", "MB_MASTER", "MB_PVS", "MB_REP", "MB_REP_ENT", "MB_REP_ENT_TYPE", "MB_RQ", "MB_RQ_ARCHIVE", "MB_SEC_ROLE"}
        arrTablesNEW = New Object() {"accessor", "ace", "acl", "brand_config", "company", "connection_info", "connection_type", "container", "expression", "fce", "fcl", "group_detail", "groups", "instance", "license", "lseed", "master", "pvs_dbname_lookup", "report", "report_entity", "report_entity_type", "request", "request_archive", "role"}
        Dim i As Integer
        ' Each replacement runs over the whole text in array order, and Replace matches plain
        ' substrings, so a name that contains another name is affected by whichever appears first.
        For i = LBound(arrTablesOLD) To UBound(arrTablesOLD)
            SQL = Replace(SQL, arrTablesOLD(i), arrTablesNEW(i))
        Next
        MetaDataEntitySubstitute = SQL
    End Function

    ''' <summary>
    ''' Routine to replace Named Entity IDs (Root Folder, Templates Path, Update Repository, etc.) for actual resolved values for SQL Purposes
    ''' </summary>
    ''' <param name="Data">The Data On which the substitutions must be applied</param>
    ''' <returns>The de-aliased data ready for SQL Execution</returns>
    Public Function SubstituteSessionVariables(Data As String) As String

        Data = Replace(Data, "@UPDATE_REPOS@", GSesh("UpdateRepositoryPath"))
        Data = Replace(Data, "@TEMPLATE_PATH@", GSesh("DefaultTemplatePath"))
        ' This token has no closing "@", unlike the two above; it is replaced by the application
        ' directory passed through WrapPath.
        Data = Replace(Data, "@APP_PATH", WrapPath(My.Application.Info.DirectoryPath))

        SubstituteSessionVariables = Data

    End Function


    ''' <summary>
    ''' Returns the report's code, or "" when the report or its code is missing.
    ''' </summary>
    Public Function GetReportCode(ReportID As Integer) As String

        Dim strSQL As String
        strSQL = "SELECT report_code FROM [report] WHERE id = " & ReportID
        GetReportCode = MapNull(GData.GetDataValue(strSQL), "")
    End Function

    ''' <summary>
    ''' MIN(id) returns the lowest id among reports sharing the code; no match gives null, which
    ''' maps to 0.
    ''' </summary>
    Public Function GetReportID(ReportCode As String) As Integer

        Dim strSQL As String
        strSQL = "SELECT Min(id) FROM [report] WHERE report_code = '" & Replace(ReportCode, "'", "''") & "'"
        GetReportID = MapNull(GData.GetDataValue(strSQL), 0)

    End Function

    ''' <summary>
    ''' The report exists when the count of rows with this id is above 0.
    ''' </summary>
    Public Function DoesReportExist(ID As Integer) As Boolean
        Dim strSQL As String
        strSQL = "SELECT COUNT(id) FROM [report] WHERE id = " & ID & ""
        DoesReportExist = MapNull(GData.GetDataValue(strSQL), 0) > 0
    End Function

    ''' <summary>
    ''' TOP 1 returns one report name for the code, or "" when no report has that code.
    ''' </summary>
    Public Function GetReportNameFromCode(ReportCode As String) As String


        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT Top 1 name FROM [report] WHERE report_code = '" & Replace(ReportCode, "'", "''") & "'"
        varRetVal = MapNull(GData.GetDataValue(strSQL), "")
        GetReportNameFromCode = (varRetVal)

    End Function

    ''' <summary>
    ''' Lowest report id with this exact name, or 0 when none.
    ''' </summary>
    Public Function GetReportIDFromName(ReportName As String) As Integer


        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT Min(id) FROM [report] WHERE name = '" & Replace(ReportName, "'", "''") & "'"
        varRetVal = MapNull(GData.GetDataValue(strSQL), 0)
        GetReportIDFromName = (varRetVal)


    End Function

    ''' <summary>
    ''' Lowest report id with this functional GUID, or 0 when none.
    ''' </summary>
    Public Function GetReportIDFromFunctionalGUID(GUID As String) As Integer

        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT Min(id) FROM [report] WHERE functional_guid = '" & Replace(GUID, "'", "''") & "'"
        varRetVal = MapNull(GData.GetDataValue(strSQL), 0)
        GetReportIDFromFunctionalGUID = (varRetVal)


    End Function

    ''' <summary>
    ''' After the user confirms, either the repository changer runs under BICore or the current
    ''' connection setting is saved as the last one and cleared; the application then relaunches
    ''' itself with the same command line and exits.
    ''' </summary>
    Public Sub SwitchMetaData()
        ' Date modified 17-SEP-2004

        If GLOB.AXLentAdmin.AskYesNoQuestion("METADATA_SWITCH") = MsgBoxResult.Yes Then
            If IsBICore() Then
                GIntegrator.LaunchReposChanger()
            Else
                ' The current connection is saved as LastConn before it is blanked, so the
                ' previous value is kept when the stored connection is cleared.
                GAPP.SaveSetting("LastConn", GSesh("Conn"), "Publisher")
                GSesh("Conn") = ""
                GAPP.SaveSetting("Conn", GSesh("Conn"), "Publisher")
            End If
            Dim strEvdaviaEXE
            Dim strEvdaviaCMDL
            Dim strEvdaviaCMD

            strEvdaviaEXE = GetEvdaviaEXEPAth()

            strEvdaviaCMDL = GSesh("CommandLine")

            ' Builds the relaunch command from the application directory, the executable name and
            ' the original command-line arguments.
            strEvdaviaCMD = WrapPath(My.Application.Info.DirectoryPath) & strEvdaviaEXE & " " & strEvdaviaCMDL

            Shell(strEvdaviaCMD, AppWinStyle.NormalNoFocus)

            ' The current instance ends right after starting the new one, so nothing after the
            ' Shell call runs in this process.
            ExitApp()

        End If

    End Sub
#End Region

    ''' <summary>
    ''' Returns login names in id order, limited to one tenant's logins when TenantID is not -1,
    ''' flattened to a one-dimensional array.
    ''' </summary>
    Public Function GetLoginNames(Optional ByVal TenantID As Integer = -1)


        Dim arrData
        If Not IsArray(arrData) Then

            If TenantID = -1 Then
                arrData = GData.GetDataArray("SELECT name FROM accesor ORDER BY id")
            Else
                arrData = GData.GetDataArray("SELECT accesor.name FROM accesor INNER JOIN tenant_accesors ON accesor.id = tenant_accesors.accesor_id WHERE tenant_accesors.tenant_id = " & TenantID & " ORDER BY accesor.id")
            End If

            If Not IsNothing(arrData) Then arrData = Array2DTo1D(arrData)
        End If

        GetLoginNames = arrData

    End Function


    ''' <summary>
    ''' Returns the largest ADO type code among the container's expressions with this source code,
    ''' or 0 when none exists.
    ''' </summary>
    Public Function GetPassThroughVarType(ByVal code As String, ByVal ContainerID As Integer) As Integer


        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT MAX(adType) FROM expression WHERE Source = '" & Replace(code, "'", "''") & "' And container_id = " & ContainerID
        varRetVal = MapNull(GData.GetDataValue(strSQL), 0)
        GetPassThroughVarType = CInt(varRetVal)


    End Function

    Public Function GetReportCount(Optional ReportCodeWildCard As String = "") As Integer

        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT COUNT(*) FROM report "
        ' The wildcard is used as a LIKE pattern, so the caller supplies the pattern characters;
        ' an empty value counts every report.
        If ReportCodeWildCard > "" Then strSQL = strSQL & "WHERE report_code like '" & Replace(ReportCodeWildCard, "'", "''") & "'"

        varRetVal = GData.GetDataValue(strSQL)
        GetReportCount = CInt(varRetVal)


    End Function

    ''' <summary>
    ''' Lowest connection id with this name, or 0 when none.
    ''' </summary>
    Public Function GetConnectionID(ByVal ConnectionName As String) As Integer


        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT Min(id) FROM [connection_info] WHERE name = '" & Replace(ConnectionName, "'", "''") & "'"
        varRetVal = MapNull(GData.GetDataValue(strSQL), 0)
        GetConnectionID = CInt(varRetVal)


    End Function

    ''' <summary>
    ''' Clears the report's show_in_pastel column, which holds the SDK-visibility flag.
    ''' </summary>
    Public Sub SwitchOffReportAvailableViaSDKFlag(ReportID As Integer)

        Dim sSQLSTRING As String

        sSQLSTRING = "UPDATE report SET show_in_pastel = 0 WHERE id = " & ReportID

        GData.ExecTransaction(sSQLSTRING)


    End Sub

    ''' <summary>
    ''' Lowest folder id from groups with this name, or 0 when none.
    ''' </summary>
    Public Function GetFolderIDFromName(FolderName As String) As Integer


        Dim varRetVal As Object
        Dim strSQL As String
        strSQL = "SELECT Min(id) FROM [groups] WHERE name = '" & Replace(FolderName, "'", "''") & "'"
        varRetVal = MapNull(GData.GetDataValue(strSQL), 0)
        GetFolderIDFromName = CInt(varRetVal)


    End Function

    ''' <summary>
    ''' The report type is stored in the consolidator column.
    ''' </summary>
    Public Sub ChangeReportType(ReportID As Integer, NewType As Integer)

        Dim sSQLSTRING As String

        sSQLSTRING = "UPDATE report SET consolidator = " & NewType & " WHERE id = " & ReportID

        GData.ExecTransaction(sSQLSTRING)


    End Sub

    Public Sub ChangeReportFunctionalGUID(ReportID As Integer, GUID As String)

        Dim sSQLSTRING As String

        sSQLSTRING = "UPDATE report SET functional_guid = '" & Replace(GUID, "'", "''") & "' WHERE id = " & ReportID

        GData.ExecTransaction(sSQLSTRING)


    End Sub

    ''' <summary>
    ''' Single quotes in the new code are doubled so the code text can sit inside the quoted SQL
    ''' literal.
    ''' </summary>
    Public Sub ChangeReportCode(ReportID As Integer, ReportCode As String)

        Dim sSQLSTRING As String

        sSQLSTRING = "UPDATE report SET report_code = '" & Replace(ReportCode, "'", "''") & "' WHERE id = " & ReportID

        GData.ExecTransaction(sSQLSTRING)

    End Sub

    ''' <summary>
    ''' Returns True only when the count is above zero; otherwise the Boolean default False stands.
    ''' </summary>
    Public Function DoesContainerExist(ByVal Name As String) As Boolean

        ' returns true if a container with this name exists

        Dim strSQL As String
        Dim intCount As Integer

        strSQL = "SELECT COUNT(*) FROM [container] WHERE name = '" & Replace(Name, "'", "''") & "'"
        intCount = CInt(GData.GetDataValue(strSQL))
        If intCount > 0 Then DoesContainerExist = True

    End Function

    ''' <summary>
    ''' These action ids line up by index with the labels from DataPumpLoadActionDescs, so both
    ''' arrays must keep the same order.
    ''' </summary>
    Public Function DataPumpLoadActionIDs()

        ' INSERT_NEW
        ' INSERT_ALL
        ' INSERT_AND_UPDATE
        ' UPDATE_EXIST_ONLY

        Dim arr
        arr = New Object() {CXLentReport.eDataPumpAction.eAppendIfNotExist,
                     CXLentReport.eDataPumpAction.eAppend,
                     CXLentReport.eDataPumpAction.eAppendOrUpdate,
                     CXLentReport.eDataPumpAction.eUpdate}
        DataPumpLoadActionIDs = arr


    End Function

    ''' <summary>
    ''' Labels in the same order as DataPumpLoadActionIDs, so index i in both arrays describes one
    ''' action.
    ''' </summary>
    Public Function DataPumpLoadActionDescs()

        ' INSERT_NEW
        ' INSERT_ALL
        ' INSERT_AND_UPDATE
        ' UPDATE_EXIST_ONLY

        Dim arr
        With GLOB.AXLentAdmin
            arr = New Object() {.GetLabel("INSERT_NEW"),
                         .GetLabel("INSERT_ALL"),
                         .GetLabel("INSERT_AND_UPDATE"),
                         .GetLabel("UPDATE_EXIST_ONLY")}
        End With
        DataPumpLoadActionDescs = arr


    End Function

    ''' <summary>
    ''' The report-set version is stored as text in master.node_name, and the update has no WHERE
    ''' clause, so every master row gets it.
    ''' </summary>
    Public Sub SetMetadataReportSetVersion(ReportSetVer As Integer)
        ' save to db
        Dim strMB As String
        strMB = "UPDATE master SET node_name = '" & ReportSetVer & "'"
        GData.ExecTransaction(strMB)

    End Sub

    ''' <summary>
    ''' Reads back the smallest node_name over the master rows and converts it to Integer, with 0
    ''' when it is null.
    ''' </summary>
    Public Function GetMetadataReportSetVersion() As Integer

        GetMetadataReportSetVersion = CInt(MapNull(GData.GetDataValue("SELECT Min(node_name) FROM [master]"), 0))
    End Function

    ''' <summary>
    ''' Searches the folder for a licence file by trying each prefix, then each version, then each
    ''' extension, so twelve patterns from "SM54*.SBE" to "GL55*.LIC"; the search stops at the first
    ''' pattern found.
    ''' </summary>
    Private Function DoesRaltazaLicenseFileExist(ByVal Path As String) As Boolean


        Dim arrVers
        arrVers = New Object() {"54", "55"}

        Dim arrLeadVers
        arrLeadVers = New Object() {"SM", "GL"}

        Dim arrExt
        arrExt = New Object() {"SBE", "PLS", "LIC"}
        Path = WrapPath(Path)
        Dim i As Integer
        Dim ii As Integer
        Dim iii As Integer
        Dim strFileSpec As String
        Dim blnFound As Boolean
        For i = LBound(arrLeadVers) To UBound(arrLeadVers)
            For ii = LBound(arrVers) To UBound(arrVers)
                For iii = LBound(arrExt) To UBound(arrExt)
                    ' Builds one pattern such as "GL55*.PLS" from the current prefix, version and
                    ' extension.
                    strFileSpec = arrLeadVers(i) & arrVers(ii) & "*." & arrExt(iii)
                    If DoesFileExist(Path & strFileSpec) Then
                        blnFound = True
                        If gblnTracing Then TraceLogMsg("SEARCH FOR FILE : " & Path & strFileSpec & " : FOUND")
                        Exit For
                    Else
                        If gblnTracing Then TraceLogMsg("SEARCH FOR FILE : " & Path & strFileSpec & " :  NOT FOUND")
                    End If
                Next
                ' Exit For leaves only the innermost loop, so blnFound is checked after each outer
                ' loop to end all three loops.
                If blnFound Then Exit For
            Next
            If blnFound Then Exit For
        Next
        DoesRaltazaLicenseFileExist = blnFound


    End Function

    ''' <summary>
    ''' Stores the cube file name for the cube definition report, with quotes doubled.
    ''' </summary>
    Public Sub UpdateCubeFileForDefinition(ID As Integer, CubeName As String)

        GData.ExecTransaction("UPDATE report SET cube_file = '" & Replace(CubeName, "'", "''") & "' WHERE id = " & ID)

    End Sub

    ''' <summary>
    ''' The revision goes into extra_2 as text and the report type into extra_3.
    ''' </summary>
    Public Sub UpdateReportTypeDetails(ID As Integer, ReportType As String, Revison As Integer)

        GData.ExecTransaction("UPDATE report SET extra_2 = '" & Revison & "' , extra_3 = '" & Replace(ReportType, "'", "''") & "' WHERE id = " & ID)

    End Sub

    ''' <summary>
    ''' Turns a copied locked report into an editable custom one: it clears the lock and lock
    ''' password, gives it a new functional GUID, appends -CUSTOM to its code within 20 characters
    ''' and clears the unlock-on-copy flag.
    ''' </summary>
    Public Sub UpdateReportAsUnLockedForUnlockOnCopy(ID As Integer)

        ' Version 4.0.0
        If (GSesh("SQLSVD") = False And GSesh("SQLCESVD") = False) Then
            ' The code is capped at 20 characters after -CUSTOM is appended, so "SALESBYREGIONQTR"
            ' becomes "SALESBYREGIONQTR-CUS", while a null code becomes "-CUSTOM"; this Jet branch
            ' uses IIF/ISNULL and LEFT.
            GData.ExecTransaction("UPDATE report SET locked = 0, locked_pswd = '', functional_guid = '" & GetGUID() & "', report_code = LEFT(iif(isnull(report_code), '', report_code) + '-CUSTOM',20), unlock_report_on_copy = 0  WHERE id = " & ID)
        Else
            ' The SQL-engine branch gives the same result with COALESCE and SUBSTRING.
            GData.ExecTransaction("UPDATE report SET locked = 0, locked_pswd = '', functional_guid = '" & GetGUID() & "', report_code = SUBSTRING(coalesce(report_code, '') + '-CUSTOM',1,20), unlock_report_on_copy = 0  WHERE id = " & ID)

        End If


    End Sub

    ''' <summary>
    ''' Repoints the union report's entity rows from the old child report to the new one; the entity
    ''' type is not filtered, so any entity of that union holding the old id is changed.
    ''' </summary>
    Public Sub UpdateUnionRepChildLink(UnionReportID As Integer, OldChildReportID As Integer, NewChildReportID As Integer)

        GData.ExecTransaction("UPDATE report_entity SET entity_id = " & NewChildReportID & " WHERE report_id = " & UnionReportID & " AND entity_id = " & OldChildReportID)

    End Sub

    ''' <summary>
    ''' ETL use is permitted when the highest role.extra_3 value across the login's assigned roles
    ''' is non-zero.
    ''' </summary>
    Public Function IsETLUsagePermitted(LoginID As Integer) As Boolean
        ' Vsn 3.0.0.11

        Dim varRet As Object
        Dim LicAllowed As Integer
        Dim strSQLString As String

        strSQLString = "SELECT MAX(role.extra_3) " &
                        "FROM ((accesor INNER JOIN role_assign ON accesor.id = role_assign.accesor_id)" &
                        "INNER JOIN  role ON role.id = role_assign.role_id)" &
                        "WHERE accesor.ID = " & LoginID

        varRet = GData.GetDataValue(strSQLString)

        ' A login with no roles gives null, which maps to 0 and so denies use.
        LicAllowed = MapNull(varRet, 0)

        IsETLUsagePermitted = If(LicAllowed = 0, False, True)

    End Function

    ''' <summary>
    ''' Same rule as the ETL check, using role.extra_2 for OLAP.
    ''' </summary>
    Public Function IsOLAPUsagePermitted(LoginID As Integer) As Boolean
        ' Vsn 3.0.0.11

        Dim varRet As Object
        Dim LicAllowed As Integer
        Dim strSQLString As String

        strSQLString = "SELECT MAX(role.extra_2) " &
                        "FROM ((accesor INNER JOIN role_assign ON accesor.id = role_assign.accesor_id)" &
                        "INNER JOIN  role ON role.id = role_assign.role_id)" &
                        "WHERE accesor.ID = " & LoginID

        varRet = GData.GetDataValue(strSQLString)

        LicAllowed = MapNull(varRet, 0)

        IsOLAPUsagePermitted = If(LicAllowed = 0, False, True)

    End Function


    ''' <summary>
    ''' An empty code is reported as non-existent without a query.
    ''' </summary>
    Public Function DoesTenantExist(TenantCode As String) As Boolean
        'Vsn 5.0.45
        Dim varRet As Integer
        If TenantCode > "" Then

            ' When this feature is unsupported the tenant check reports no tenant, so tenant
            ' lookups need that feature.
            If FeatureSupported(FeatureSet.eAdditionalConnectionTypes) Then
                varRet = GData.GetDataValue("SELECT COUNT(*) FROM tenant WHERE code = '" & CleanSQLParam(TenantCode) & "'")
            Else
                varRet = 0
            End If

            DoesTenantExist = varRet > 0

        Else
            DoesTenantExist = False
        End If

    End Function

    ''' <summary>
    ''' Inserts a tenant using the code as both code and name; it does not check for an existing
    ''' code first.
    ''' </summary>
    Public Function CreateTenant(ByVal TenantCode As String)
        ' Vsn 5.0.45

        Dim strSQL As String

        strSQL = "INSERT INTO tenant (code, name) VALUES ('" & CleanSQLParam(TenantCode) & "', '" & CleanSQLParam(TenantCode) & "')"

        GData.ExecTransaction(strSQL)

    End Function

    Public Sub PurgetenantConnectionCache(Optional TenantID As Integer = -1)
        ' Vsn 5.0.45
        ' clear the whole catalog list for each connection
        ' this is because the list only contains active views, which change with BI usage
        ' as such if the status of the view CATALOG in the list change the list has to be refreshed
        ' otherwise only the limited subset of views that were once created will be available

        Dim strSQL As String
        ' -1 clears the cache for every tenant; any other id clears only that tenant's rows.
        If TenantID = -1 Then
            strSQL = "DELETE FROM tenant_conn_cache"
        Else
            strSQL = "DELETE FROM tenant_conn_cache WHERE tenant_id = " & TenantID
        End If
        GData.ExecTransaction(strSQL)

    End Sub

    ''' <summary>
    ''' Each call creates a new BICore object and sets its entry password before returning it.
    ''' </summary>
    Public Function GetBICoreObject()
        Dim objBI As Object = New ALBICORE.BICore
        objBI.EntryPassword = "<ENTRY_PASSWORD>"
        GetBICoreObject = objBI
    End Function

    ''' <summary>
    ''' Creates a repository entry in the BICore repository manager for the given solution, filling
    ''' in type, paths, engine name, code and connection details, then adds and saves it. Errors are
    ''' logged, not raised.
    ''' </summary>
    Public Sub WriteRepositoryRecordToReposManager(ByVal BICoreSolutionID As Integer, ReposCode As String, ByVal TemplatesPath As String, CubesPath As String, ConnServer As String, ConnCatalog As String, ConnUserId As String, ConnPassword As String)
        On Error GoTo ThrowError

        Dim BI = GetBICoreObject()
        Dim Repos = BI.Product(BICoreSolutionID).RepositoryManager.GetNewRepository
        With Repos
            ' SQL-engine repositories get type 2 and a cubes path; all others get type 1 and no
            ' cubes path.
            If GSesh("SQLSVD") Or GSesh("SQLCESVD") Then
                .Type = 2
                .CubesPath = CubesPath
            Else
                .Type = 1
            End If
            .TemplatesPath = TemplatesPath
            .BIEngine = My.Application.Info.AssemblyName
            .code = ReposCode
            .Connection.Server = ConnServer
            .Connection.Catalog = ConnCatalog
            .Connection.UserID = ConnUserId
            .Connection.Password = ConnPassword
        End With
        ' The new repository is added before Save is called, so the addition is not persisted
        ' without the Save.
        BI.Product(BICoreSolutionID).RepositoryManager.AddRepository(Repos)
        BI.Product(BICoreSolutionID).RepositoryManager.Save()

        BI = Nothing

        Exit Sub

' Any failure drops the object reference and logs the error number, source and description, so
' callers cannot tell from this routine whether the write succeeded.
ThrowError:
        BI = Nothing
        GLOB.Logger.LogError(Err.Number, Err.Source, Err.Description)
    End Sub

    ''' <summary>
    ''' Builds a Jet OLE DB connection string for repositories of type 1 only; for any other type
    ''' the string is left unset.
    ''' </summary>
    Public Function GetManagedRepositorySVDConnString(ManagedRepository) As String

        ' Version 5.1.0
        Dim strSQLConnString As String

        If ManagedRepository.Type = 1 Then
            strSQLConnString = "Provider=Microsoft.Jet.OLEDB.4.0;" &
                                "Data Source=" & ManagedRepository.Connection.Catalog
            ' A trailing ";" is added when missing so the password section starts a new setting.
            If Not Right(strSQLConnString, 1) = ";" Then strSQLConnString = strSQLConnString & ";"
            strSQLConnString = strSQLConnString & "Jet OLEDB:Database Password=@@SVD_PASSWORD@@;"
            ' The password token in the template is replaced with the fixed password text.
            strSQLConnString = Replace(strSQLConnString, "@@SVD_PASSWORD@@", "<SVD_PASSWORD>")
        End If

        GetManagedRepositorySVDConnString = strSQLConnString
    End Function

    ''' <summary>
    ''' Returns the format column of the connection type, or "" when it is null.
    ''' </summary>
    Public Function GetConnectionTypeConnectMask(ConnectionTypeID As Integer) As String
        'Version 6.1.15
        Dim strSQL As String
        Dim varVal

        strSQL = "SELECT format FROM connection_type WHERE id = " & ConnectionTypeID
        varVal = MapNull(GData.GetDataValue(strSQL), "")

        GetConnectionTypeConnectMask = varVal


    End Function

    ''' <summary>
    ''' Returns the tenant id for the code, or -1 when no tenant has it.
    ''' </summary>
    Public Function GetTenantIDFromCode(TenantCode As String) As Integer

        Dim varVal As Object
        varVal = GData.GetDataValue("SELECT TOP 1 id FROM tenant WHERE code = '" & CleanSQLParam(TenantCode) & "'")
        GetTenantIDFromCode = MapNull(varVal, -1)

    End Function

    ''' <summary>
    ''' Returns one column from the tenant connection cache for all tenants or for a named list,
    ''' flattened to one dimension. BICore filters the list by tenant name and other builds by
    ''' database catalog, each sorted by that column.
    ''' </summary>
    Public Function GetTenantListDetails(DetailField As Object, Optional NamedList As String = "")

        Dim strSQLString As String


        If NamedList > "" Then
            ' The list text is parsed into an array, and each item is cleaned and quoted, so "A,B"
            ' becomes the IN list "'A','B'".
            Dim arrListed = GetArratListOFTenantsFromString(NamedList)
            Dim i As Integer
            For i = LBound(arrListed) To UBound(arrListed)
                arrListed(i) = "'" & CleanSQLParam(arrListed(i)) & "'"
            Next
            NamedList = Array1DToString(arrListed, ",", True, False)
        End If


        ' An empty list returns every cached row, with no ordering.
        If NamedList = "" Then
            strSQLString = "SELECT  [" & DetailField & "] FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id "
        Else
            ' Tenant Names is not set only on the SQL, as it seem that certain features of 
            ' tenant management became reduntdant, tenat name was an optional property, that could be used if the is no DB Catlaog specified.
            If IsBICore() Then
                strSQLString = "SELECT [" & DetailField & "] FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id WHERE name in (" & NamedList & ") "
                strSQLString = strSQLString & " ORDER BY name"
            Else
                strSQLString = "SELECT  [" & DetailField & "] FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id WHERE db_catalog in (" & NamedList & ") "
                strSQLString = strSQLString & " ORDER BY db_catalog "
            End If
        End If

        Dim varCol = GData.GetDataArray(strSQLString)
        If IsArray(varCol) Then varCol = Array2DTo1D(varCol)

        GetTenantListDetails = varCol

    End Function

    ''' <summary>
    ''' The list text is parsed as CSV, so a single item gives a one-element array.
    ''' </summary>
    Public Function GetArratListOFTenantsFromString(NamedList As String)
        ' the NamedList string represents the entities to be rotrieve from the table
        ' it can be a single item or a CSV list of data 
        ' OR a cached CSV list
        ' in this case we read the list and return a string
        'Version 6.1.15
        Return GetArrayListFromCSVString(NamedList)
    End Function

    Public Function GetTenantNames(Optional NamedList As String = "")


        GetTenantNames = GetTenantListDetails("name", NamedList)

    End Function

    Public Function GetTenantCatalogs(Optional NamedList As String = "")


        GetTenantCatalogs = GetTenantListDetails("db_catalog", NamedList)

    End Function

    ''' <summary>
    ''' Returns the database catalog of the first cache row for the tenant name.
    ''' </summary>
    Public Function GetTenantCatalog(TenantName As String) As String

        Dim varCol
        Dim strSQLString As String

        strSQLString = "SELECT TOP 1 db_catalog FROM tenant_conn_cache LEFT JOIN tenant ON tenant_conn_cache.tenant_id = tenant.id WHERE tenant.name = '" & Replace(TenantName, "'", "''") & "'"


        varCol = GData.GetDataValue(strSQLString)


        GetTenantCatalog = varCol

    End Function

    ''' <summary>
    ''' Collects the names of views created by the pre-use scripts of the connection's containers,
    ''' upper-cased and without duplicates. When no container has a script, the result is left
    ''' unset.
    ''' </summary>
    Public Function GetMetaDataCreatedViewList(ConnectionID As Integer)
        ' Return the List of views that ae created after the Creation of the basic 
        ' Connection or Metadata
        '
        Dim varCol
        Dim varRet
        ' Rows come back column by column, so (0, i) is the container id and (1, i) its script.
        varCol = GData.GetDataArray("SELECT id, exec_pre_use_script FROM [container] WHERE exec_pre_use_script IS NOT NULL AND connection_info_id = " & ConnectionID)

        Dim arrViews
        Dim intPos As Integer
        Dim strViewName As String

        If IsArray(varCol) Then
            Dim i As Integer
            For i = LBound(varCol, 2) To UBound(varCol, 2)
                ' Clean the SQL to sucht there is only one Blank Space in all Instances
                varCol(1, i) = UCase(varCol(1, i))
                ' Each double-space replacement halves runs of spaces, and newlines become spaces
                ' in between, so up to four spaces end up as one and "CREATE  VIEW" still matches.
                varCol(1, i) = Replace(varCol(1, i), "  ", " ")
                varCol(1, i) = Replace(varCol(1, i), vbNewLine, " ")
                varCol(1, i) = Replace(varCol(1, i), "  ", " ")


                ' Find the Location of "CREATE VIEW", any word after created will then be the NAme of the to be Created VIEW
                intPos = InStr(varCol(1, i), "CREATE VIEW")

                ' Only the first CREATE VIEW in each script is read; a script creating several
                ' views contributes one name.
                If intPos > 0 Then

                    ' The view name starts one character after "CREATE VIEW"; for 'CREATE VIEW
                    ' "V_SALES" AS SELECT' the remainder is '"V_SALES" AS SELECT'.
                    strViewName = Mid(varCol(1, i), intPos + Len("CREATE VIEW") + 1)
                    intPos = InStr(strViewName, " ")

                    ' Once we have PARSED the Word we can clean it to its compponents
                    If intPos > 0 Then strViewName = Left(strViewName, intPos)
                    ' Left keeps the separating space, which Trim removes; with no following space
                    ' the whole remainder is kept as the name.
                    strViewName = Trim(strViewName)
                    ' Double quotes are removed, so "V_SALES" and V_SALES count as the same view.
                    strViewName = Replace(strViewName, Chr(34), "")
                    strViewName = UCase(strViewName)

                    ' The IsIn check keeps each view name once even when several containers create
                    ' the same view.
                    If Not IsIn(arrViews, strViewName) Then

                        arrViews = AddToArray(arrViews, strViewName)

                    End If

                End If
            Next


            varRet = arrViews

        End If

        GetMetaDataCreatedViewList = varRet


    End Function

    ''' <summary>
    ''' Counts the dimension entities of a cube definition, with 0 when the count is null.
    ''' </summary>
    Public Function GetCubeDefDimensionCount(CubeDefID As Integer)

        GetCubeDefDimensionCount = MapNull(GData.GetDataValue("SELECT COUNT(*) FROM report_entity WHERE report_entity_type_id = " & eRptEntityTypes.eRptEntity_CubeDefDimension & " AND report_id = " & CubeDefID), 0)

    End Function

    Public Function GetReportFolderID(ReportID As Integer) As Integer

        Dim strSQL
        Dim varRet As Object
        ' member_type = 1 limits the lookup to report members of group_detail.
        strSQL = "SELECT group_id from group_detail where member_type = 1 and member_id = " & ReportID
        varRet = CInt(GData.GetDataValue(strSQL))

        GetReportFolderID = varRet
    End Function

#Region "Data Management"

    ''' <summary>
    ''' Makes a disconnected, writable copy of a recordset by saving it in ADTG format to a
    ''' temporary file and reopening that file with the MSPersist provider under optimistic locking.
    ''' The source is closed and released unless the caller asks to keep it.
    ''' </summary>
    Private Function CloneRecordsetViaTempFile(ByRef rstX As Recordset, Optional ByVal CloseSourceRecordsetOncomplete As Boolean = True) As Recordset

        On Error GoTo HandleError
        Dim strTmpFile As String
        ' A GUID file name keeps concurrent copies from colliding in the temp folder.
        strTmpFile = GetGUID()

        strTmpFile = WrapPath(WinTempPath()) & strTmpFile & ".tmp"
        rstX.Save(strTmpFile, PersistFormatEnum.adPersistADTG)

        Dim rstC As Recordset
        rstC = New Recordset
        ' Opening with the MSPersist provider and adCmdFile loads the saved rows into a new
        ' recordset that has no link to the original connection.
        rstC.Open(strTmpFile, "Provider=MSPersist", , LockTypeEnum.adLockOptimistic, CommandTypeEnum.adCmdFile)
        ' The file is deleted right after opening, as the reopened recordset no longer needs it.
        Kill(strTmpFile)

        ' The source is closed only when asked; ApplySystemVariableAliasing passes False so it can
        ' still return the original on error.
        If CloseSourceRecordsetOncomplete Then
            rstX.Close()
            rstX = Nothing
        End If

        CloneRecordsetViaTempFile = rstC

        Exit Function

' Any failure raises the caching error with the original description and the temp file path, and
' the routine returns nothing.
HandleError:
        Dim strError As String
        strError = Err.Description
        GLOB.AXLentAdmin.Errors("ERROR_CACHING_DATA").RaiseMe(New Object() {strError, strTmpFile})
        Exit Function

    End Function

#End Region


    ''' <summary>
    ''' Reads one field of an entity row by id; the field and table names are inserted as given. A
    ''' missing row returns the mapped default as a string, and a null field returns the same
    ''' default.
    ''' </summary>
    Public Function GetEntityValue(ByVal EntityTableName As String, ByVal FieldName As String, ByVal EntityID As Integer, Optional ByVal MapEmptyOrNullValue As Object = "") As String

        Dim varRet As Object
        varRet = GData.GetDataValue("SELECT " & FieldName & " FROM [" & EntityTableName & "] WHERE id = " & EntityID)
        If IsNothing(varRet) Then
            GetEntityValue = CStr(MapEmptyOrNullValue)
        Else
            GetEntityValue = MapNull(varRet, MapEmptyOrNullValue)
        End If

    End Function
End Module
