' Moves rows from a source recordset into a target table for a report's data pump, and runs
' optional SQL batches before and after the load. PumpData reads the report's settings and
' prepares the pump connection. It then takes one of three paths: it clones tables from a second
' connection, it runs only the scripts for an ETL script, or it opens an updateable target
' recordset and appends or updates each source row, matched through a key filter.
' FieldToFieldValue copies each column value, and ReleasePumpTarget closes the target and
' connection when an error occurs. CloneAllTables and CloneTable walk the source catalog table by
' table, and they keep the target's column limit in two class fields across calls.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility


Partial Friend Class CXLentRender


    ''' <summary>
    ''' Data is read forward from its current position until EOF, and RepID chooses the report whose
    ''' settings drive every step. Any error jumps to goHandler, which releases the target and
    ''' raises DATA_PUMP_ERROR unless the error number is -1.
    ''' </summary>
    Private Sub PumpData(ByRef Data As ADODB.Recordset, ByVal RepID As Integer)
        On Error GoTo goHandler

        Dim oDataFetched As CData
        oDataFetched = New CData

        If goShellInfo IsNot Nothing Then oDataFetched.UIInfo = goShellInfo


        Dim oRep As CXLentReport

        oRep = ThisReport(RepID)
        Dim blnIsETLScript As Boolean = oRep.IsETLScript
        Dim blnIsDBCloner As Boolean = oRep.IsDBCloner

        Dim nRecMaxLen As Integer
        Dim nRecUpdated As Integer
        Dim nTotalUpdated As Integer

        Dim vPKeyActionLoad As Boolean
        Dim vPKeyActionUPD As Boolean


        Dim j As Integer
        Dim fld As ADODB.Field
        Dim vPKCriteria As String
        Dim sSQL As String



        Dim vRecActionLoad As Boolean
        Dim vRecActionUpdate As Boolean
        ' eAppendOrUpdate sets both flags, eAppendIfNotExist sets only load, and eUpdate sets only
        ' update. When neither flag is set, no key lookup is done and every source row is
        ' appended.
        vRecActionLoad = oRep.DataPumpRecordLoadAction = CXLentReport.eDataPumpAction.eAppendIfNotExist Or oRep.DataPumpRecordLoadAction = CXLentReport.eDataPumpAction.eAppendOrUpdate

        vRecActionUpdate = oRep.DataPumpRecordLoadAction = CXLentReport.eDataPumpAction.eUpdate Or oRep.DataPumpRecordLoadAction = CXLentReport.eDataPumpAction.eAppendOrUpdate

        Dim vRecExist As Boolean

        Dim vTrimStrings As Boolean = oRep.DataPumpTrimStringsOnLoad
        Dim vTranslateETLAccessToSQL As Boolean = oRep.TranslateETLAccessToSQL
        Dim container As PLLIB.IBrowsable = oRep.MyContainer
        Dim eContainerType As CXLentContainer.eContainerTypes
        Dim eTargetLoad As CXLentReport.eDataPumpAction
        Dim varSplitStmts As Object
        ' With no container, eContainerType keeps its default value, and a container that reports
        ' NoData sets it to -1. Only eStoredProc and eSQLQuery change how source columns are
        ' mapped later on.
        If container IsNot Nothing Then
            With container
                If .NoData = False Then
                    Dim oContainer As CXLentContainer = XCast.CastXContainer(container)
                    eContainerType = oContainer.ContainerSourceType
                Else
                    eContainerType = -1
                End If
            End With
        End If

        Dim TargetUniqueKey As Object

        ' TargetUniqueKey is indexed as an array of target field names, and Nothing turns off key
        ' matching.
        TargetUniqueKey = oRep.DataPumpTargetUniqueKey
        eTargetLoad = oRep.DataPumpRecordLoadAction

        Dim strSQLString As String
        strSQLString = oRep.DataPumpDDL
        ' strSQLString only tests whether any statement is left once comments are stripped. The
        ' batch itself is split again from DataPumpDDL.
        strSQLString = RemoveScriptComments(strSQLString)
        ' ">>" separates statements in both the pre-load and the post-load scripts.
        Const strSQLSplit As String = ">>"
        Dim strPostLoadSQL As String
        strPostLoadSQL = oRep.DataPumpPostLoadScript
        strPostLoadSQL = RemoveScriptComments(strPostLoadSQL)

        With oRep.DataPumpConnection
            ' For ETL scripts, the connection variables are cached and the on-connect script runs
            ' before the connection string is copied to oDataFetched.
            If blnIsETLScript Then
                .CacheAllConnectionVariables(True)
                .ExecuteOnConnectScript()
            End If
            oDataFetched.ConnectionString = .ConnectionString
        End With

        If strSQLString > "" Then
            varSplitStmts = Split(RemoveScriptComments(oRep.DataPumpDDL), strSQLSplit)
            RaiseEvent ETLStatus("Executing SQL Statements")
            ' The pre-load batch runs interactively unless unattended execution is set, and the
            ' last argument allows Access SQL to be translated.
            oDataFetched.ExecConditionalTransactionBatch(varSplitStmts, Not gblnUnattendedExec, GLOB.AXLentAdmin.GetLabel("STAT_APPLY_PRE_DATA_TRANSFORM"), Tracing, "", False, True, 0, vTranslateETLAccessToSQL)
            RaiseEvent ETLStatus("SQL Statements Executed")
        End If
        ' The report reference is dropped here, and every later step reads the settings again
        ' through ThisReport(RepID).
        oRep = Nothing

        Dim nOrdinal As Integer

        Dim vKeyOrdinals As Object
        Dim targetData As ADODB.Recordset

        Dim SourceFldIndex As Object

        Dim dbSourceDB As CData
        Dim oExec As CXLentExec

        ' A blank or "*" target clones every table, and any other value goes to CloneTable as a
        ' comma-separated list. The source connection is closed afterwards.
        If blnIsDBCloner Then
            With ThisReport(RepID)
                dbSourceDB = New CData
                dbSourceDB.ConnectionString = .DataCloneSourceConnection.ConnectionString
                If IsIn(New Object() {"", "*"}, .DataPumpTargetSQL) Then
                    CloneAllTables(dbSourceDB.Connection(), oDataFetched.Connection())
                Else
                    CloneTable(.DataPumpTargetSQL, dbSourceDB.Connection(), oDataFetched.Connection())
                End If
                dbSourceDB.DisConnect()
            End With
        ElseIf blnIsETLScript = False And blnIsDBCloner = False Then
            With ThisReport(RepID)

                RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_OPEN_TARGET"))
                targetData = oDataFetched.GetUpdateableRecordset(.DataPumpTargetSQL, "")
                RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_TARGET_OPENED"))

                ' Columns are copied by position, up to the smaller field count. For example, a
                ' source with 8 fields and a target with 5 fields copies only target fields 0 to
                ' 4.
                If Data.Fields.Count > targetData.Fields.Count Then
                    nRecMaxLen = targetData.Fields.Count
                Else
                    nRecMaxLen = Data.Fields.Count
                End If

                ' Truncation deletes the target rows one at a time through the recordset and saves
                ' each deletion.
                If .DataPumpTruncateFirst Then
                    RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_EMPTYING_TARGET"))
                    Do While Not targetData.EOF
                        targetData.Delete()
                        targetData.Update()
                        targetData.MoveNext()
                    Loop
                    RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_TARGET_EMPTIED"))
                End If
            End With

            RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_EXTRACT_AND_LOAD"))

            nRecUpdated = 0

            ' This builds a filter template with one placeholder per key, such as "ID = @0@ AND
            ' Code = w@1@w", where w is the wrapper that the type attribute gives for that field's
            ' data type. vKeyOrdinals(j) holds the key's position in the target; if the name
            ' matches more than once, the last match wins, and if it never matches, the element
            ' stays Nothing.
            If Not IsNothing(TargetUniqueKey) Then
                ReDim vKeyOrdinals(UBound(TargetUniqueKey))
                For j = LBound(TargetUniqueKey) To UBound(TargetUniqueKey)
                    nOrdinal = 0
                    Dim strWrapper As String
                    strWrapper = ""

                    For Each fld In targetData.Fields

                        If fld.Name = TargetUniqueKey(j) Then
                            vKeyOrdinals(j) = nOrdinal
                            strWrapper = GetDataTypeAttribute(fld.Type, "WRAPPER", "")

                        End If
                        nOrdinal = nOrdinal + 1
                    Next

                    ' vPKCriteria starts empty, and each key adds one clause to it.
                    vPKCriteria = vPKCriteria & TargetUniqueKey(j) & " = " & strWrapper & "@" & CStr(j) & "@" & strWrapper

                    If Not j = UBound(TargetUniqueKey) Then vPKCriteria = vPKCriteria & " AND "
                Next
            End If

            ' For stored-procedure or query containers, the source positions come from the child
            ' report's alias rows, flattened to one dimension. Otherwise target column j reads
            ' source column j.
            If eContainerType = CXLentContainer.eContainerTypes.eStoredProc Or eContainerType = CXLentContainer.eContainerTypes.eSQLQuery Then
                SourceFldIndex = Array2DTo1D(GetReportAliases(CurrChildReportID).GetRows, -1)
            Else
                ReDim SourceFldIndex(Data.Fields.Count - 1)

                For j = LBound(SourceFldIndex) To UBound(SourceFldIndex)
                    SourceFldIndex(j) = j
                Next
            End If

            'Grab next record
            Do While Not Data.EOF
                If vRecActionLoad Or vRecActionUpdate Then
                    sSQL = vPKCriteria


                    'Apply Key-to-Key MatchUp
                    If Not IsNothing(TargetUniqueKey) Then
                        ' Each placeholder @j@ gets the value of the source field that maps to the
                        ' key's target ordinal. A key missing from the target raises
                        ' ETL_TARGET_KEY_NOT_FOUND for every row.
                        For j = LBound(TargetUniqueKey) To UBound(TargetUniqueKey)
                            ' The key value is read from the source field mapped to the ordinal that
                            ' the key has in the target. Single quotes are doubled so the value
                            ' stays inside the filter literal.
                            If Not IsNothing(vKeyOrdinals(j)) Then
                                'get the value of the target index for the source pkey from data
                                'This needs to handle Numbers, Bools, and Strings
                                sSQL = Replace(sSQL, "@" & CStr(j) & "@", Replace(CStr(Data.Fields(SourceFldIndex(vKeyOrdinals(j))).Value), "'", "''"))
                            Else
                                GLOB.AXLentAdmin.Errors("ETL_TARGET_KEY_NOT_FOUND").RaiseMe(New Object() {TargetUniqueKey(j)})
                            End If
                        Next
                    End If
                    ' After filtering, a non-empty target means a match exists. vRecExist means
                    ' "append": there is no match and loading is allowed. With eAppendIfNotExist
                    ' and a match, neither flag is set and the row is skipped.
                    targetData.Filter = sSQL
                    vPKeyActionLoad = Not targetData.EOF
                    vRecExist = Not vPKeyActionLoad And vRecActionLoad
                    vPKeyActionUPD = (vPKeyActionLoad And vRecActionUpdate)

                Else
                    ' With no key action, every row is appended. vPKeyActionUPD is not read in
                    ' this case, because the append branch is taken first.
                    vRecExist = True
                End If
                ' Progress is reported and cancellation is checked on every 1000th appended row.
                If vRecExist Then
                    nRecUpdated = nRecUpdated + 1
                    targetData.AddNew()
                    For j = 0 To nRecMaxLen - 1
                        Dim srcFld As ADODB.Field
                        Dim targFld As ADODB.Field
                        srcFld = Data.Fields(SourceFldIndex(j))
                        targFld = targetData.Fields(j)
                        FieldToFieldValue(srcFld, targFld, vTrimStrings)
                    Next

                    targetData.Update()
                    If (nRecUpdated Mod 1000) = 0 Then
                        RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_RECORDS_INSERTED", New Object() {nRecUpdated}))
                        CancelIfNeeded(False) 'Check for CancelKey
                    End If
                ElseIf vPKeyActionUPD Then
                    nTotalUpdated = nTotalUpdated + 1

                    For j = 0 To nRecMaxLen - 1
                        Dim srcFld As ADODB.Field
                        Dim targFld As ADODB.Field
                        srcFld = Data.Fields(SourceFldIndex(j))
                        targFld = targetData.Fields(j)
                        FieldToFieldValue(srcFld, targFld, vTrimStrings)
                    Next
                    targetData.Update()
                    If (nTotalUpdated Mod 1000) = 0 Then
                        RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_RECORDS_UPDATED", New Object() {nTotalUpdated}))
                        CancelIfNeeded(False) 'Check for CancelKey
                    End If
                End If
                Data.MoveNext()
            Loop

            ' These are the final totals, reported even when they are not multiples of 1000.
            RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_RECORDS_INSERTED", New Object() {nRecUpdated}))
            RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_RECORDS_UPDATED", New Object() {nTotalUpdated}))
            ' From here to the post-load step, errors are ignored while the target is closed and
            ' released.
            On Error Resume Next 'this has to be here because for some reason it takes exception to closing a Recordset
            RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_CLOSING_TARGET"))
            If targetData.State = ADODB.ObjectStateEnum.adStateOpen Then targetData.Close()
            targetData = Nothing

        End If
        oExec = Nothing


        ' Normal error handling is restored for the post-load batch and for the bookkeeping that
        ' follows.
        On Error GoTo goHandler
        With ThisReport(RepID)
            If strPostLoadSQL > "" Then
                RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_APPLYING_DATA_TRANSFORMS"))
                ' The post-load batch is split on ">>" in the same way as the pre-load batch, and
                ' it runs on the same connection.
                varSplitStmts = Split(RemoveScriptComments(strPostLoadSQL), strSQLSplit)
                oDataFetched.ExecConditionalTransactionBatch(varSplitStmts, Not gblnUnattendedExec, "Applying Data Transformations", Tracing, "", False, True, 0, vTranslateETLAccessToSQL)
                RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_DATA_TRANSFORMS_APPLIED"))
            End If

            ' When the report has a functional GUID and the target holds a process_steps table,
            ' the current time is stamped into that step's row. Quotes in the GUID are doubled.
            If Len(.FunctionalGUID) > 0 Then
                If DoesTableExist("process_steps", oDataFetched.Connection()) Then oDataFetched.ExecTransaction("UPDATE process_steps SET last_processed = '" & VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss") & "' WHERE functional_guid = '" & Replace(.FunctionalGUID, "'", "''") & "'")
            End If
            oDataFetched.DisConnect()
            oDataFetched = Nothing
        End With


        Exit Sub
' The error number and description are captured before cleanup runs, because the cleanup sets On
' Error Resume Next.
goHandler:
        Dim nErrNum As Integer = Err.Number
        Dim sErrDesc As String = Err.Description
        ReleasePumpTarget(targetData, oDataFetched)
        If nErrNum <> -1 Then GLOB.AXLentAdmin.Errors("DATA_PUMP_ERROR").RaiseMe(New Object() {sErrDesc})
    End Sub
    ''' <summary>
    ''' Errors are ignored here so that cleanup itself never raises. The references are closed but
    ''' not set to Nothing.
    ''' </summary>
    Private Sub ReleasePumpTarget(ByRef TargetData As ADODB.Recordset, ByRef DataFetched As CData)
        On Error Resume Next
        If TargetData IsNot Nothing Then
            If TargetData.State = ADODB.ObjectStateEnum.adStateOpen Then TargetData.Close()
        End If
        If DataFetched IsNot Nothing Then DataFetched.DisConnect()
    End Sub
    ''' <summary>
    ''' Values are not converted. A source that is not a date going into a date column, or not
    ''' numeric going into a number column, only raises an error when its non-null value fails
    ''' IsDate or IsNumeric.
    ''' </summary>
    Private Sub FieldToFieldValue(ByRef oFldSrc As ADODB.Field, _
                                    ByRef oFldTarg As ADODB.Field, _
                                    ByVal TrimStrings As Boolean)
        'Notes:
        'This should handle Numbers, Bools, and Strings

        Dim nSourceFldType As eFieldTypeGeneral
        Dim nTargFldType As eFieldTypeGeneral

        nSourceFldType = GetDataTypeAttribute(oFldSrc.Type, "TYPE", "")
        nTargFldType = GetDataTypeAttribute(oFldTarg.Type, "TYPE", "")

        'just to raise an error if the types aren't compatible.
        If nTargFldType = eFieldTypeGeneral.eDate And Not nSourceFldType = eFieldTypeGeneral.eDate Then
            If Not IsDBNull(oFldSrc.Value) Then
                If Not IsDate(oFldSrc.Value) Then
                    GLOB.AXLentAdmin.Errors("FIELD_EXPECTS_A_DATE").RaiseMe(New Object() {oFldSrc.Name, oFldTarg.Name})
                End If
            End If
        End If

        If nTargFldType = eFieldTypeGeneral.eNumber And Not nSourceFldType = eFieldTypeGeneral.eNumber Then
            If Not IsDBNull(oFldSrc.Value) Then
                If Not IsNumeric(oFldSrc.Value) Then
                    GLOB.AXLentAdmin.Errors("FIELD_EXPECTS_A_NUMBER").RaiseMe(New Object() {oFldSrc.Name, oFldTarg.Name})
                End If
            End If
        End If

        ' Strings are cut to the target's DefinedSize before they are trimmed. For example,
        ' "ABCDEFGHIJ" into a size-5 field gives "ABCDE", and " AB  CD " with trimming gives " AB
        ' " and then "AB". Nulls and other types are assigned as they are.
        If nSourceFldType = eFieldTypeGeneral.eString And Not IsDBNull(oFldSrc.Value) Then
            If TrimStrings Then
                oFldTarg.Value = Trim(VB.Left(CStr(oFldSrc.Value), oFldTarg.DefinedSize))
            Else
                oFldTarg.Value = VB.Left(CStr(oFldSrc.Value), oFldTarg.DefinedSize)
            End If
        Else
            oFldTarg.Value = oFldSrc.Value
        End If
    End Sub
    ''' <summary>
    ''' The catalog lists the source schema, and only entries of type "TABLE" are cloned.
    ''' YieldUserControl wraps each table's clone.
    ''' </summary>
    Public Sub CloneAllTables(ByRef SourceConn As ADODB.Connection, _
                                        ByRef TargetConn As ADODB.Connection)
        Dim oCatalog As ADOX.Catalog
        Dim cat_tbl As ADOX.Table
        oCatalog = New ADOX.Catalog

        With oCatalog
            .ActiveConnection = SourceConn
        End With
        For Each cat_tbl In oCatalog.Tables
            If cat_tbl.Type = "TABLE" Then
                YieldUserControl(True)
                CloneTable(cat_tbl.Name, SourceConn, TargetConn)
                YieldUserControl(False)
            End If
        Next
        oCatalog = Nothing
    End Sub
    ''' <summary>
    ''' The target's column limit is fetched on the first CloneTable call for this instance and
    ''' reused after that, even if a later call passes a different target connection.
    ''' </summary>
    Private numColsAllowed As Integer
    Private numColsAllowedSet As Boolean
    ''' <summary>
    ''' TableName may be a comma-separated list, and double quotes are removed from each name. Each
    ''' table is opened client-side, static and read-only, then handed with the column limit to
    ''' CloneTableExist.
    ''' </summary>
    Public Sub CloneTable(ByVal TableName As String, _
                                    ByRef SourceConn As ADODB.Connection, _
                                    ByRef TargetConn As ADODB.Connection)
        If Not numColsAllowedSet Then numColsAllowed = GetMaxColsAllowed(TargetConn) : numColsAllowedSet = True
        Dim Source As ADODB.Recordset
        Dim SQLStr As String


        Dim tablesA As Object
        tablesA = Split(TableName, ",")

        Dim t As Integer
        For t = LBound(tablesA) To UBound(tablesA)
            tablesA(t) = Replace(tablesA(t), """", "")
            SQLStr = "SELECT * FROM " & tablesA(t)
            Dim startTime As Date
            startTime = Now
            Source = New ADODB.Recordset

            With Source
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .CursorType = ADODB.CursorTypeEnum.adOpenStatic
                .LockType = ADODB.LockTypeEnum.adLockReadOnly

                ' If the open fails, the message is shown and the loop moves on to the next table,
                ' and Resume Next stays in effect until a later open succeeds.
                On Error Resume Next 'Just in case of an error opening RS
                .Open(SQLStr, SourceConn)
                If Err.Number <> 0 Then
                    MsgBox(Err.Description, MsgBoxStyle.OkOnly, "", "", 0)
                Else
                    RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_OPENED_SOURCE", New Object() {tablesA(t)}))
                    On Error GoTo 0
                    CloneTableExist(TargetConn, tablesA(t), Source, numColsAllowed)
                End If

            End With

            ' The source recordset is closed and released for each table before the next one is
            ' opened.
            If Source.State = ADODB.ObjectStateEnum.adStateOpen Then Source.Close()
            Source = Nothing
            Dim endTime As Date
            endTime = Now
        Next t
    End Sub
End Class
