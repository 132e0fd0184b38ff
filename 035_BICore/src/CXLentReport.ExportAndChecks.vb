Option Strict Off
Option Explicit On

Imports ADODB
Imports PLLIB

Partial Friend Class CXLentReport
    Implements IBrowsable
    Implements IEditable
    Implements IDeletable
    Implements IDescribable
    Implements IDisplay
    Implements ICopy
    Implements IParseable
    Implements ICustomMethods
    Implements ISignalUI
    Implements IMoveable
    Implements IPermissionCheck
    Implements _IExposeMandatoryFields

    'array of useful stuff about the ROC

    Private Function SubstituteParameters(ByVal WhereClause As String, ByVal ParamVals As Object, ByVal MatchParamIdentifiers As Boolean, ByVal ArrParamOps As Object) As String

        Dim intParamCntr As Integer
        Dim intParamTextStart As Integer
        Dim intParamTextEnd As Integer
        Dim strParamNewVal As String
        Dim strBeforeVal As String
        Dim strAfterVal As String
        Dim strTempString As String
        Dim blnNotReqired As Boolean 'check if the param
        'if tempvals is nothing then do nothing
        If _
            IsArray(ParamVals) Then
            If MatchParamIdentifiers Then
                'remember though, for this to work properly you have
                'to have only two pairs of column arrays....one for
                'select and one for sort....hence the 2 in ParamVals(1, cntr)
                'for the paramname, while for value you pass in
                'ParamVals(2,cntr)
                For intParamCntr = LBound(ParamVals, 2) To UBound(ParamVals, 2)
                    blnNotReqired = False
                    'find the param text string and replace with the
                    'passed in name in the ParamVals array
                    If IsIn(New Object() {CXLentOperator.eOperators.eIn, CXLentOperator.eOperators.eNotIn}, ArrParamOps(intParamCntr)) Then
                        'hopefully it is a comma sepparated list and not a single quote
                        'if the user put single quote in then it would error on search
                        blnNotReqired = True
                    End If
                    If Not blnNotReqired Then
                        If InStr(ParamVals(2, intParamCntr), "'") > 0 Then
                            ParamVals(2, intParamCntr) = ReplaceSingleQuotes(ParamVals(2, intParamCntr))
                        End If
                    End If
                    WhereClause = Replace(WhereClause, ParamVals(1, intParamCntr), ParamVals(2, intParamCntr))
                Next intParamCntr
            Else
                'again keep in mind this function operates on the
                'multidimensional array used for the where clause
                'the params differ slightly...in the whereclause
                'they look like <PARAM:id999>displaytext</PARAM:id999> so
                '...we need to replace the displaytext with the passed
                'in values and extract the ids for the reformationand
                'appending of the params to the string
                Dim arrParams As Object
                'so will the params be passed through unedited
                Dim blnPasssThrough As Boolean
                'if true then check to see if its an array if so if this param id
                'is 0 then it is, if 1 it isn't...otherwise nothing changes
                'ie original code functions perfectly and all by passes to parameterised
                'actions where passthroughparams=true are left intact
                blnPasssThrough = HasPassthroughParameters()
                arrParams = GetParameterPassThroughIndicatorArray()
                For intParamCntr = LBound(ParamVals, 2) To UBound(ParamVals, 2)
                    blnNotReqired = False
                    'if we are on passthroughparamaters then "shortcircuit the calcs
                    'and jump to the next param" but do this only if a parameterised
                    'action exists i.e. the change didn't occur if params are already
                    'resolved...in that case the funcationality worked fine...no need to fiddle it
                    If blnPasssThrough Then
                        'if not an array then assume all parameters have the same setting
                        If IsArray(arrParams) Then
                            'to avoid reference errors when an array was passed back INCORRECTLY
                            If Not intParamCntr > UBound(arrParams, 1) Then
                                'do nothing, if else the param is paramerterised already and we
                                'leave the original code running as before
                                If arrParams(intParamCntr) = 1 Then
                                    GoTo NextparamCntr
                                Else
                                    'just cruise through and let the original code work its magic!
                                End If
                            End If
                        End If
                    End If
                    intParamTextStart = InStr(WhereClause, "<PARAM:")
                    If intParamTextStart > 0 Then 'if it didnt find the identifier then look no further
                        strBeforeVal = Left(WhereClause, intParamTextStart - 1)
                        intParamTextEnd = InStr(WhereClause, "></PARAM:")
                        'extract the id from the string bounded by the identifier
                        strTempString = Mid(WhereClause, intParamTextEnd + 9)
                        'split the where clause
                        intParamTextEnd = InStr(strTempString, ">")
                        strAfterVal = Mid(strTempString, intParamTextEnd + 1)

                        If IsIn(New Object() {CXLentOperator.eOperators.eIn, CXLentOperator.eOperators.eNotIn}, ArrParamOps(intParamCntr)) Then
                            'hopefully it is a comma sepparated list and not a single quote
                            'if the user put single quote in then it would error on search
                            blnNotReqired = True
                        End If
                        If Not blnNotReqired Then
                            If InStr(ParamVals(2, intParamCntr), "'") > 0 Then
                                ParamVals(2, intParamCntr) = ReplaceSingleQuotes(ParamVals(2, intParamCntr))
                            End If
                        End If
                        strParamNewVal = ParamVals(2, intParamCntr)
                        'and reconstruct the whereexpression
                        WhereClause = strBeforeVal & strParamNewVal & strAfterVal
                    End If
NextparamCntr:
                Next intParamCntr
            End If
        End If
        '
        SubstituteParameters = WhereClause

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : ClearHistory
    ' DateTime  : 04/03/2004 16:27
    ' Purpose   : Clear the history for the report.
    '---------------------------------------------------------------------------------------
    Public Sub ClearHistory()
        AssertPermissionCheck(New Object() {eSecuredActions.eClrInstHst, eSecuredActions.eRptSettings}, -1)
        If GLOB.AXLentAdmin.AskYesNoQuestion("PURGE_INSTANCE_HISTORY", Nothing, "") = MsgBoxResult.Yes Then
            modMetaData.PurgeInstanceHistory(Me.ID)
        End If
    End Sub
    Public Sub ExportRep(Optional ByVal ExportFileName As String = vbNullString, Optional ByVal NewReportName As String = vbNullString, Optional ByVal IncludePromptMetabasePrompts As Boolean = True, Optional ByVal IncludeSuccessMessage As Boolean = True, Optional ByVal UseExportProtectionOptions As Boolean = False)

        AssertPermissionCheck(New Object() {eSecuredActions.eClrInstHst, eSecuredActions.eExportRpt}, -1)

        Dim oUIMess As ObvoLor.PLRepOut

        Dim lngErrorNumber As Integer
        Dim strErrorDescription As String
        Dim strErrorSource As String
        Dim DestinationFileName As String
        Dim lngReportID As Integer
        Dim lngConnId As Integer
        Dim strConnName As String
        Dim strConnType As String
        Dim strUpdateExecutablePath As String

        '************************************************************************************************
        ' Check whether the report is valid.
        '************************************************************************************************

        If IsCubeDefinition() Then
            PreRunAssertions(False, True)
        Else
            PreRunAssertions(True, True)
        End If

        'Get report name for export
        ' Then, check if a new name was passed in to this function
        ' Otherwise, use the regular name
        DestinationFileName = If(NewReportName > vbNullString, NewReportName, Name)

        ' get the connection variables
        lngReportID = ID
        strUpdateExecutablePath = GSesh.Item("UpdateRepositoryPath") & "MAKECAB.EXE"

        oUIMess = New ObvoLor.PLRepOut
        With oUIMess
            .Connection = GData.Connection
            On Error Resume Next
            .ConnectionString = SVDConn("")
            On Error GoTo 0
            TrySetResourceCollection(oUIMess, CStringResfactory.jalleLixCoreDLLModule.ePLINOOUT)
            'and the Alias for launching the ARE and Template Manager are got from config
            .AdminToolAlias = GIntegrator.AdministratorAlias
            .ReportManagerAlias = GIntegrator.ReportManagerAlias

            If Me.IsConsolidationReport Or Me.IsETLScript Then
                'have to do a different setting of the variables used to set the Path when creating the export file
                lngConnId = -1
                strConnName = "N/A"
                strConnType = "N/A"
            Else
                If Me.IsUnionReport Or Me.IsETLPackage() Or Me.IsFusionHTMLReport Then
                    lngConnId = -1
                    strConnName = "N/A"
                    strConnType = "N/A"
                Else
                    lngConnId = Me.MyContainer.ID
                    strConnName = Me.MyConnection.Name
                    strConnType = Me.MyConnectionType.Name
                End If
            End If

            On Error Resume Next
            .SolutionID = CInt(GSesh.Item("SolutionID"))
            .PromptExportSucceed = IncludeSuccessMessage
            .PromptExportMetabaseVersion = IncludePromptMetabasePrompts
            .RequestedExportWithReportProtection = UseExportProtectionOptions
            .ExporterCompanyIdentifier = CStr(GSesh.Item("CompanyName"))
            On Error GoTo 0

            TrySetSpecialExportOptions(oUIMess)
            On Error Resume Next
            Err.Clear()
            TrySetMetabaseVersionOptions(oUIMess)

            .ExportReport(lngReportID, lngConnId, DestinationFileName, strConnName, strConnType, strUpdateExecutablePath, ExportFileName, False, CInt(GSesh.Item("LicenseLevel")), CBool(GSesh.Item("AbsolutePathing")), CStr(GSesh.Item("DefaultTemplatePath")))
            If Err.Number Then
                With Err()
                    strErrorDescription = Err.Description
                    lngErrorNumber = Err.Number
                    strErrorSource = .Source
                    PushError(lngErrorNumber, strErrorSource, strErrorDescription, "", "")
                    If (lngErrorNumber = 450) Or (lngErrorNumber = 448) Then
                        On Error GoTo 0
                        GLOB.AXLentAdmin.Errors.Item("IMP_OUT_MODULE_OUTDATED").RaiseMe()
                    Else
                        On Error GoTo 0
                        PopError(CError.RaiseActions.eRaiseAndClear)
                    End If
                    On Error GoTo 0
                End With
            Else
                On Error GoTo 0
            End If
            .Connection = Nothing
        End With

        oUIMess = Nothing

    End Sub
    Private Sub TrySetMetabaseVersionOptions(ByRef oExp As Object)
        On Error Resume Next
        If IsBICore() Then
            If Not IsSimplyAccounting() Then
                oExp.MetabaseVersionOptions = Split(GetMetabaseVersion(), " ")
            End If
            Err.Clear()
        End If
    End Sub
    Private Sub TrySetSpecialExportOptions(ByRef oExp As Object)
        On Error GoTo L0
        If CBool(GSesh.Item("IncrementVersionOnExport")) Then
            oExp.IncrementVersionOnExport = True
        End If

        If CBool(GSesh.Item("RequireSystemType")) Then
            oExp.RequireSystemType = True
            oExp.SystemTypeLookpFile = GSesh.Item("SystemTypeLookpFile")
        End If

        If CBool(GSesh.Item("RequirereportFunctionalType")) Then
            oExp.RequirereportFunctionalType = True
            oExp.ReportFunctionalTypeLookupFile = GSesh.Item("ReportFunctionalTypeLookupFile")
        End If

        If CBool(GSesh.Item("RequireTargetConnectionSpecifier")) Then
            oExp.RequireTargetConnectionSpecifier = True
            oExp.TargetConnectionSpecifierFile = GSesh.Item("TargetConnectionSpecifierFile")
        End If

        If CBool(GSesh.Item("RequireTargetFolderSpecifier")) Then
            oExp.RequireTargetFolderSpecifier = True
            oExp.TargetFolderSpecifierFile = GSesh.Item("TargetFolderSpecifierFile")
        End If

        If CBool(GSesh.Item("CreateTextFileForVersionControl")) Then
            oExp.CreateTextFileForVersionControl = True
        End If

        Exit Sub
L0:
        GLOB.AXLentAdmin.Errors.Item("OBVOLOR_6_8_360_REQUIRED").RaiseMe()
    End Sub

    Public Sub Deallocate()

        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
            rstData = Nothing
        End If
        moParent = Nothing
        moChildren = Nothing
        moParentGroup = Nothing

        moUI = Nothing

    End Sub
    Public Sub LogRequest()
        Dim SchedulerCommand As String
        'the job will be to refrsh the report

        SchedulerCommand = Me.SchedulerCommand(False, False, True, 0, False, False)
        CreateRequest(Name & Now(), ID, SchedulerCommand, eRequestStatus.eWaiting, CXLentRender.eSupportedOutputFormats.eXLS, My.Application.Info.AssemblyName, GetOSUserName(), GetWorkstationName(), Now(), 1)
    End Sub

    Public Function GetDefaultParamValues()
        Dim arrTemp

        If Me.IsUnionReport() Or Me.IsETLPackage() Then
            Dim vUnionKids As Object
            Dim oTempRep As CXLentReport
            Dim cntr As Integer

            vUnionKids = GetUnionQueryChildren(Me, "entity_id")
            For cntr = LBound(vUnionKids) To UBound(vUnionKids)
                oTempRep = modIxsaNixReport.GetReport(vUnionKids(cntr))


                arrTemp = oTempRep.GetParamValues(New CShellUIInfo(), "", True, True, False, PLACE_HOLDER_FORMAT, 0)
                If IsArray(arrTemp) Then
                    If IsArray(GetDefaultParamValues) Then
                        GetDefaultParamValues = Union2DArrays(GetDefaultParamValues, arrTemp)
                    Else
                        GetDefaultParamValues = arrTemp
                    End If
                End If
            Next
        Else
            GetDefaultParamValues = GetParamValues(New CShellUIInfo(), "", True, True, False, PLACE_HOLDER_FORMAT, 0)
        End If


    End Function


    Public Function IsCubeReport() As Boolean
        If CBool(FeatureSupported(eBIXFeatures.eCubeGenerationFeature)) Then
            Dim lngReportType As CXLentGroup.enumReportTypes
            lngReportType = MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
            IsCubeReport = (lngReportType = CXLentGroup.enumReportTypes.eCubeReport)
        Else
            IsCubeReport = False
        End If

    End Function

    Public Function IsCubeDefinition() As Boolean
        If CBool(FeatureSupported(eBIXFeatures.eCubeGenerationFeature)) And CBool(FeatureSupported(eBIXFeatures.eCubeDefinitionFeature)) Then
            Dim lngReportType As CXLentGroup.enumReportTypes
            lngReportType = MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
            IsCubeDefinition = (lngReportType = CXLentGroup.enumReportTypes.eCubeDef)
        Else
            IsCubeDefinition = False
        End If

    End Function


    Public Function IsDataPump() As Boolean
        'For now this only returns true for DB Cloner defintions cant see any other major uses for ETL
        'this doesnt currently check for etl license
        'only checks for enabler 29, the etl feature is now rolled back but at the noment it doesnt affect
        'DB Cloner
        If CBool(FeatureSupported(eBIXFeatures.eCubeGenerationFeature)) And CBool(FeatureSupported(eBIXFeatures.eETLFeature)) Then
            Dim lngReportType As CXLentGroup.enumReportTypes
            lngReportType = MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
            IsDataPump = (lngReportType = CXLentGroup.enumReportTypes.eETLDataPump)
        Else
            IsDataPump = False
        End If

    End Function

    Public Function IsETLScript() As Boolean
        'note no singular enabler for etl, to be compatible with being rolled back I have used cube generation and cube defs
        If CBool(FeatureSupported(eBIXFeatures.eCubeGenerationFeature)) And CBool(FeatureSupported(eBIXFeatures.eETLFeature)) Then
            Dim lngReportType As CXLentGroup.enumReportTypes
            lngReportType = MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
            IsETLScript = (lngReportType = CXLentGroup.enumReportTypes.eETLScript)
        Else
            IsETLScript = False
        End If

    End Function
    Public Function IsDBCloner() As Boolean
        'note no singular enabler for etl, to be compatible with being rolled back I have used cube generation and cube defs
        If CBool(FeatureSupported(eBIXFeatures.eCubeGenerationFeature)) And CBool(FeatureSupported(eBIXFeatures.eETLFeature)) Then
            Dim lngReportType As CXLentGroup.enumReportTypes
            ' gets the report type and is it a DB Cloner definition
            lngReportType = MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
            IsDBCloner = (lngReportType = CXLentGroup.enumReportTypes.eETLDBCloner)
        Else
            IsDBCloner = False
        End If

    End Function

    Public Sub GenerateCubeFromReport()
        Dim blnSucc As Boolean
        Dim lngID As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        lngID = Me.ID

        blnSucc = modIxsaNixReport.GenerateCube(Me, Nothing)

        If blnSucc Then
            Me.Refresh()
            Me.SSeek(lngID)
            moUI.mnuRefresh_Click()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            With GLOB.AXLentAdmin.Messages.Item("GENERATE_CUBE_SUCCESS")
                MsgBox(.Value, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, gstrSystemName, "", 0)
            End With
        Else
            'do nothing, cube generation error is handles in the function above
        End If

    End Sub

    Public Sub AddToFilter(ByVal NewFilter As String)

        If CStr(rstData.Filter) = CStr(ADODB.FilterGroupEnum.adFilterNone) Then
            rstData.Filter() = NewFilter
        Else
            rstData.Filter() = rstData.Filter() & " AND (" & NewFilter & ")"
        End If

    End Sub

    Private Sub SecurityAssertUserLevel(ByVal UserLevel As Integer, ByVal Action As Object)
        'dont assert the action if usersecurity not supported
        If CBool(FeatureSupported(eBIXFeatures.eRichPermissionModel)) Then
            Dim lngRepAccess As Integer
            'only assert the user level if user level security in use
            If (GSesh.Item("@SECURITY_MODEL_ID@") = CXLentReport.eSecurityModel.eUserLevelSecurity) Then
                lngRepAccess = Me.ReportUserLevel
                ' get the required access display and user access

                If IsIn(Action, eSecuredActions.eSavReptas) Then
                    'assert that the user has high enough access to perform the action
                    ' the user level has to be at least equal to the access
                    ' level for the report in order to run it.
                    ' if it isnt then raise an error.
                    If UserLevel < lngRepAccess Then
                        ' throw the enxt exxception
                        GLOB.AXLentAdmin.Errors.Item("USER_LEVEL_TO_LOW_FOR_REPORT_RUN").RaiseMe(New Object() {UserLevel, lngRepAccess})
                    End If
                Else
                    'assert the maint level also for locking an unlocking of records
                    If Not IsIn(New Object() {"F"}, GSesh.Item("@REPORT_MAINT_LEVEL@")) Then
                        'then ensure that the user has user and maint level to run the report
                        GLOB.AXLentAdmin.Errors.Item("USER_MAINT_LEVEL_TO_LOW_FOR_ACTION").RaiseMe(New Object() {GetMaintLevelDesc(CStr(GSesh.Item("@REPORT_MAINT_LEVEL@"))), GetMaintLevelDesc("F")})
                    ElseIf UserLevel < lngRepAccess Then
                        ' throw the enxt exxception
                        GLOB.AXLentAdmin.Errors.Item("USER_LEVEL_TO_LOW_FOR_REPORT_ACTION").RaiseMe(New Object() {UserLevel, lngRepAccess})
                    End If
                End If

            End If
        End If
    End Sub

    Private Sub AssertDataPumpConfigured()
        Dim strWarnings As String
        If Not (DataPumpRecordLoadAction = CXLentReport.eDataPumpAction.eAppend) And IsNothing(DataPumpTargetUniqueKey) Then
            GLOB.AXLentAdmin.Errors.Item("ETL_TARGET_NEEDS_UNIQUE_KEY").RaiseMe(New Object() {Name, DataPumpLoadActionDescs(FindFirst(DataPumpLoadActionIDs, DataPumpRecordLoadAction))})
        End If
        strWarnings = DataPumpWarnings()
        'check that the data pump report is properly configured
        If Len(strWarnings) > 0 Then
            GLOB.AXLentAdmin.Errors.Item("ETL_CONFIG_ERRORS").RaiseMe(New Object() {strWarnings})
        End If
    End Sub

    Private Function DataPumpWarnings() As String
        'this subdiscovers if the report is syntactically correctly configured
        Dim intTargetField As Integer
        Dim intRepField As Integer
        Dim blnStrictPositionalMapping As Boolean
        Dim strTargetSQL As String
        Dim strKey As String
        blnStrictPositionalMapping = True
        strTargetSQL = UCase(Trim(DataPumpTargetSQL))

        'first build up a list of erros
        If DataPumpTargetSQL <= "" Then
            DataPumpWarnings = DataPumpWarnings & " " & GLL("NO_TARGET_SQL", Nothing) & vbNewLine
        Else
            If blnStrictPositionalMapping Then
                'check if the target fields list matches or is greater than tjhe number of rep columns
                intTargetField = UBound(Split(strTargetSQL, ",")) + 1
                intRepField = GetRepColumnCount(ID)
                If intTargetField < intRepField Then
                    DataPumpWarnings = DataPumpWarnings & GLL("ASRT_TOO_FEW_TARGET_FIELDS", CStr(intTargetField), CStr(intRepField)) & vbNewLine & vbNewLine
                ElseIf intTargetField > intRepField Then
                    DataPumpWarnings = DataPumpWarnings & GLL("ASRT_TOO_FEW_SOURCE_FIELDS", CStr(intRepField), CStr(intTargetField)) & vbNewLine & vbNewLine
                End If
            End If
            Dim vUniqKeys As Object

            vUniqKeys = Me.DataPumpTargetUniqueKey
            If Not IsNothing(vUniqKeys) Then
                Dim cntr As Integer
                For cntr = LBound(vUniqKeys) To UBound(vUniqKeys)
                    strKey = CStr(vUniqKeys(cntr))
                    If InStr(strTargetSQL, UCase(strKey)) <= 0 And InStr(strTargetSQL, "*") <= 0 Then 'if not its not correctly configured
                        DataPumpWarnings = DataPumpWarnings & GLL("ASRT_UNIQ_KEY_NOT_IN_TARGET", strKey) & vbNewLine & vbNewLine
                    End If
                Next
            End If
        End If
    End Function

    Private Sub AssertETLScriptConfigured()
        'check that the data pump report is properly configured

        If Not (DataPumpDDL > vbNullString) Then
            GLOB.AXLentAdmin.Errors.Item("ETL_SCRIPT_EMPTY").RaiseMe(New Object() {Name})
        End If

    End Sub

End Class
