Option Strict Off
Option Explicit On

Imports PLLIB

Imports PLLIB.Errors
Imports ADODB
Imports Microsoft.VisualBasic

Partial Class CXLentReport
    Implements IBrowsable, IEditable, IDeletable, IDescribable, _
                IDisplay, ICopy, IParseable, ICustomMethods, ISignalUI, IMoveable, IPermissionCheck, _
                _IExposeMandatoryFields

#Region " Helper Constants "

    Private Const PLACE_HOLDER_FORMAT As String = "<ph>n</ph>"

#End Region

#Region " Class level variables "

#End Region

    Public Sub CustomMandatoryAssertions() Implements _IExposeMandatoryFields.CustomMandatoryAssertions
    End Sub

    Public Function ActionMove(ByVal OriginalPlaceID As Integer, ByVal NewPlaceID As Integer) As Object Implements PLLIB.IMoveable.ActionMove
        On Error GoTo HandleErrs
        Dim bTransStarted As Boolean
        ' A target of -1 returns Nothing and changes nothing, while moving to the same folder
        ' returns False.
        If NewPlaceID = -1 Then Exit Function
        If OriginalPlaceID = NewPlaceID Then Return False

        ' Removing the old group and assigning the new one run in one transaction, so a failure in
        ' either leaves the report in its original folder.
        GData.Connection.BeginTrans() : bTransStarted = True
        RemoveGroupAssignment(RawData.Fields("gd_id").Value)
        AssignToGroup(NewPlaceID, ID, IIf(eLaunchMode = eRunMode.eOLAP, CXLentGroup.enumGroupEntities.eOLAPDef, CXLentGroup.enumGroupEntities.eReport))
        GData.Connection.CommitTrans() : bTransStarted = False

        Return NewPlaceID
HandleErrs:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        ActionMove = False
        ' Roll back only if the transaction was started, because an error before BeginTrans has
        ' nothing to undo.
        If bTransStarted Then GData.Connection.RollbackTrans() : bTransStarted = False
    End Function
    Public Function [Move]() As Object Implements IMoveable.Move
        AssertPermissionCheck(New Object() {eSecuredActions.eReadMYO, eSecuredActions.eMoveMYO})
        Dim currentParentID As Integer = Parent.ID
        Return MoveIMoveable(Me, 1, -1)
    End Function

    Public Function Parse() As String Implements IParseable.Parse
        AssertPermissionCheck(New Object() {eSecuredActions.eReadMYO, eSecuredActions.eParseMYO})
        On Error Resume Next
        PreRunAssertions(False, False)
        ' An empty string means the report passed its pre-run checks. Otherwise the error text is
        ' returned instead of raised.
        If Err.Number Then Parse = Err.Description Else Parse = ""
    End Function

    ''' <summary>
    ''' Returns true if this report is a consolidation report
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsConsolidationReport() As Boolean
        ' Every report-kind test returns False when the consolidated-reports feature is off,
        ' IsStandardReport included. A null consolidator counts as a normal report.
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eConsolidationReport : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a standard report
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsStandardReport() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eNormalReport : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a union report
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsUnionReport() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eUnionReport : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a Package report
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsETLPackage() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eETLPackage : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a Fusion XML report
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsFusionXMLReport() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eFusionXML : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a Fusion HTML report.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsFusionHTMLReport() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eFusionHTML : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a SubQuery report
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsSubQueryReport() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eSubQueryReport : Return True
        End Select
    End Function
    ''' <summary>
    ''' Returns true if this report is a Excel Link report.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsExcelLinkReport() As Boolean
        If Not FeatureSupported(eFeatureConstants.eConsolidatedReports) Then Exit Function
        Select Case CType(MapNull(RawData.Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport), CXLentGroup.enumReportTypes)
            Case CXLentGroup.enumReportTypes.eExcelLinkReport : Return True
        End Select
    End Function
    ''' <summary>
    '''Returns True if report is using BluePrint Template
    ''' </summary>
    ''' <remarks></remarks>
    Public Function IsUsingBluePrintTemplate() As Boolean
        If Not FeatureSupported(eFeatureConstants.eTemplateReports) Then Exit Function
        ' A null udf_int_2 reads as 0, and any non-zero value is taken as True.
        Return MapNull(RawData.Fields("udf_int_2").Value, 0)
    End Function
    Private Function GetSQLExpression(ByRef rstFields As Recordset) As Object
        Dim lkupAggregates As CLookupData
        lkupAggregates = goIxsaNixFactory.GetLookupDataObject(CXLentFactory.eSupportedLookupObjects.eAggregates)
        Dim prefix As String
        Dim postfix As String
        ' A positive aggregator wraps the expression as Code(expression) using the lookup code. An
        ' id not found in the lookup raises an error naming the entity and the report.
        If MapNull(rstFields.Fields("Aggregator").Value, 0) > 0 Then
            If lkupAggregates.SSeek(rstFields.Fields("Aggregator").Value) Then
                prefix = lkupAggregates.Code & "("
                postfix = ")"
            Else
                GLOB.AXLentAdmin.Errors("UNKNOWN_AGGREGATOR").RaiseMe(New Object() {rstFields.Fields("report_entity_name").Value, Name})
            End If
        Else
            prefix = ""
            postfix = ""
        End If
        Return prefix & GetSQLCESafeValue(rstFields, "expression_source") & postfix
    End Function
#Region "Report Scheduling "

    Public Sub GenerateSchedulingCommand()
        Dim command As String
        AssertEvdaviaExpressFeature(eExpressDisabled.eDisGenSchedule, True)
        AssertFeatureExpired(eTrialableFeautures.eSchedulerCommand)
        AssertPermissionCheck(New Object() {eSecuredActions.eReadMYO, eSecuredActions.eParseMYO})
        command = SchedulerCommand(False, False, False)
        ' An empty command, which is also what a cancel returns, leaves the clipboard untouched
        ' and shows no message.
        If command > vbNullString Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(command)
            MsgBox(GLL("SCHEDULING_COMMAND_PROMPT", command), vbInformation, GLL("SCHEDULING_COMMAND", Nothing), "", 0)
Now_Check_If_No_Output:
            ' These report kinds are warned when no output file is set, but the command has
            ' already been copied by this point.
            If IsUnionReport() Or IsStandardReport() Or IsCubeReport() Or IsSubQueryReport() Then
                If OutputGenerateFile <= vbNullString Then
                    MsgBox(GLL("SCHEDULE_REPORT_WITH_NO_OUTPUT", Nothing), vbInformation, GLL("HEAD_WARNING", Nothing), "", 0)
                Else
                    'may not have output value as the report designer-

                    '                    prompt the designer but stil generate command.

                End If
            End If
        End If
    End Sub

    Private Sub ScheduleReport()
        modDotNetAddOns.ScheduleReportAndFrequency(Name, ID, SchedulerCommand(False, False, True), False)
    End Sub

    Public Function GetParamString(ByVal Parameters As Object) As String
        Dim i As Integer
        Dim cmdBase As String
        'Get the lowerbound of Parameters which will be the offset of our place holder indicies n
        Dim lOffset As Integer = 0 - LBound(Parameters)
        ' The template is built with defaults and placeholders starting at index 0, without the
        ' shell path and without connection settings.
        cmdBase = SchedulerCommand(True, True, True, 0, False)
        For i = LBound(Parameters) To UBound(Parameters)
            ' Placeholders are numbered from 0 whatever the array's lower bound. For a 1-based
            ' array lOffset is -1, so Parameters(1) replaces "<ph>0</ph>" and Parameters(2)
            ' replaces "<ph>1</ph>".
            cmdBase = Replace(cmdBase, Replace(PLACE_HOLDER_FORMAT, "n", i + lOffset), Parameters(i))
        Next
        Return cmdBase
    End Function

    Public Function SchedulerCommand(Optional ByVal ReturnWithDefaults As Boolean = False, _
                                        Optional ByVal ReturnWithPlaceHolders As Boolean = False, _
                                        Optional ByVal OmitShellPath As Boolean = False, _
                                        Optional ByVal OffsetPlaceHolderIndex As Integer = 0, _
                                        Optional ByVal AppendConnectionCmdLineParams As Boolean = True, _
                                        Optional ByRef UserCancelled As Boolean = False) As String
        UserCancelled = False
        AssertPermissionCheck(New Object() {eSecuredActions.eReadMYO, eSecuredActions.eParseMYO})
        Dim Params, RawCMD As String, i As Integer
        Dim paramStr As String, result As Object
        Dim bCancel As Boolean
        If Not OmitShellPath Then
            ' The executable path is quoted so a folder with spaces stays one argument, and -RU
            ' carries this report's ID.
            Params = """" & WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe"""
            Params = Params & " -RU" & ID
        End If

        If IsUnionReport() Or IsETLPackage() Then
            'i'm expecting luUnionLink to point to entities in the rdMasterDetail
            'table (hence the weird query) against this union report so a sub-query
            'will work as good as a view would in SQL
            Dim colMembers As Object
            Dim reports As CXLentReport
            colMembers = GetUnionQueryChildren(Me, "entity_id")
            'loop through the collection of report ids
            For i = LBound(colMembers) To UBound(colMembers)
                reports = GetReport(colMembers(i))
                ' Member commands omit the shell path and connection settings so those appear only
                ' once in the outer command. Their placeholder numbering starts after the "~~"
                ' segments counted in all earlier members' output, and a cancel in any member
                ' cancels the whole command.
                RawCMD = reports.SchedulerCommand(ReturnWithDefaults, ReturnWithDefaults, True, IIf(paramStr > vbNullString, CountOccurences(paramStr, "~~") + 1, 0), False, bCancel)
                If bCancel Then
                    UserCancelled = True
                    Exit Function
                End If
                'If we already have params and this one will add some then
                'add delimeter
                If RawCMD > vbNullString And paramStr > vbNullString Then
                    RawCMD = "~~" & RawCMD
                End If
                'Add on any params
                paramStr = paramStr & RawCMD
            Next i

            paramStr = Trim(paramStr)
            'We have all the params, lets add to run command if there are any
            If paramStr > vbNullString Then
                Params = Params & " -P" & paramStr

            End If
            ' When the shell path is omitted, only the bare parameter list is returned, without "
            ' -P", so a parent union report can splice it into its own list.
            If OmitShellPath Then
                Params = paramStr
            End If
        Else


            result = GetParamValues(New CShellUIInfo(), "", True, ReturnWithDefaults, ReturnWithPlaceHolders, PLACE_HOLDER_FORMAT, OffsetPlaceHolderIndex)
            ' A non-array result that is False means the user cancelled the parameter prompt.
            ' Nothing means there are no parameters, and an array carries the values.
            If Not (IsNothing(result) Or IsArray(result)) Then
                If result = False Then
                    UserCancelled = True
                    Exit Function
                End If
            End If
            If IsArray(result) Then

                If Not OmitShellPath Then
                    Params = Params & " -P"
                End If
                ' Each parameter takes three fields from rows 1 to 3 joined by "[_]", and
                ' parameters are separated by "~~". Two parameters give "a[_]b[_]c~~d[_]e[_]f".
                For i = LBound(result, 2) To UBound(result, 2)
                    Params = Params & result(1, i) & "[_]"
                    Params = Params & result(2, i) & "[_]"
                    Params = Params & result(3, i)
                    If Not i = UBound(result, 2) Then
                        Params = Params & "~~"
                    End If
                Next i


            End If
        End If
        ' Connection settings are appended only at the top level. Nested member calls pass False
        ' so they are not repeated.
        If AppendConnectionCmdLineParams Then
            Params = Params & GetPastelPartnerCmd()
            Params = Params & GetAutoConnectCmd()
            Params = Params & GetEvolutionCmd()
            Params = Params & GetSecurityCmd()
            Params = Params & GetVIPPayrollCmd()
            Params = Params & GetRowMaskCmd()
            Params = Params & GetTenantCmd(False)
            SchedulerCommand = Params
        Else
            SchedulerCommand = Params
        End If

    End Function

#End Region

    Public Sub AssertPermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) Implements IPermissionCheck.AssertPermissionCheck
        ' A single action is wrapped in an array so the checks below always receive a list.
        If Not IsArray(Action) Then Action = New Object() {Action}
        If OverrideID = -1 Then
            SecurityAssertionFCE(GSECURER_REP, (Action))
        Else
            SecurityAssertionFCE(GSECURER_REP, (Action))
        End If

        ' The checks run in order: feature, then access to this report (or OverrideID with no
        ' name), then user level. Any failing check raises, so later checks run only if earlier
        ' ones pass.
        If OverrideID = -1 Then
            SecurityAssertionACE(GSECURER_REP, ID, Action, Name)
        Else
            SecurityAssertionACE(GSECURER_REP, OverrideID, Action, "")
        End If

        SecurityAssertUserLevel(GSesh("@USER_ACCESS_LEVEL_ID@"), Action)

    End Sub

    Public Function PermissionCheck(ByVal Action As Object, Optional ByVal OverrideID As Integer = -1) As Boolean Implements IPermissionCheck.PermissionCheck
        On Error Resume Next
        ' Assertion errors are turned into False here instead of being raised to the caller.
        AssertPermissionCheck((Action), OverrideID)
        PermissionCheck = (Err.Number = 0)
        Exit Function
    End Function
    ''' <summary>
    ''' Wraps the value of a string enclosing the value in quotes or apostraphes 
    ''' while preserving any embedded delimeters in other places in the string. i.e.
    ''' tenants
    ''' </summary>
    ''' <param name="ParamVals">param string containing tenants or vat codes or union report.&lt;param&gt;</param>
    ''' <param name="TType">The data type code&lt;param&gt;</param>
    ''' <returns></returns>
    Private Function WrapParam(ByVal ParamVals As Object, ByVal TType As Integer)
        ' Values containing double quotes are first parsed as a quoted list. If that parse fails,
        ' they fall back to a plain comma split.
        If InStr(ParamVals, """") > 0 Then
            On Error Resume Next
            WrapParam = WrapParamQuotedList(ParamVals, TType)
            If Err.Number Then
                Err.Clear()
                On Error GoTo 0
                WrapParam = WrapParamCommaList(ParamVals, TType)
            End If

        Else
            WrapParam = WrapParamCommaList(ParamVals, TType)
        End If
    End Function
    ''' <summary>
    ''' Wraps the value of a string enclosing the value in quotes or apostraphes 
    ''' while preserving any embedded delimeters in other places in the string. i.e.
    ''' tenants and company ids
    ''' </summary>
    ''' <param name="ParamVals">param string containing tenants or vat codes or union report.&lt;param&gt;</param>
    ''' <param name="TType">The data type code&lt;param&gt;</param>
    ''' <returns></returns>
    ''' <remarks>This is the first function tried because if there are no quotes wrapping the values we get errors for 
    ''' GetArratListOFTenantsFromString</remarks>
    Private Function WrapParamQuotedList(ByVal ParamVals As Object, ByVal TType As Integer)

        Dim s As String, p As String, i As Integer, x As String
        s = GetDataTypeAttribute(TType, "WRAPPER", "")

        x = ParamVals
        ParamVals = GetArratListOFTenantsFromString(x)
        If Not IsNothing(ParamVals) Then
            If IsArray(ParamVals) Then
                x = "" 'reset
                For i = LBound(ParamVals) To UBound(ParamVals)
                    ' Each parsed element is enclosed in the type's wrapper and joined with
                    ' commas. With an apostrophe wrapper, elements A and B give 'A','B'.
                    x = x & s & ParamVals(i) & s
                    If Not UBound(ParamVals) = i Then

                        x = x & ","

                    End If
                Next i
            End If
        End If
        WrapParamQuotedList = x
    End Function
    ''' <summary>
    ''' Wraps the value of a string enclosing the value in quotes or apostraphes 
    ''' while preserving any embedded delimeters in other places in the string. i.e.
    ''' datasets
    ''' </summary>
    ''' <param name="ParamVals">param string containing , delimeted data set names&lt;param&gt;</param>
    ''' <param name="TType">The data type code&lt;param&gt;</param>
    ''' <returns></returns>
    Private Function WrapParamCommaList(ByVal ParamVals As Object, ByVal TType As Integer)

        Dim s As String, p As String, i As Integer, x
        s = GetDataTypeAttribute(TType, "WRAPPER", "")

        ' Every comma gets the wrapper on both sides, then the whole value is enclosed. With an
        ' apostrophe wrapper, "A,B" becomes "'A','B'", and an empty wrapper leaves the value
        ' unchanged.
        ParamVals = Replace(ParamVals, ",", s & "," & s)
        ParamVals = s & ParamVals & s
        WrapParamCommaList = ParamVals
    End Function

    Public Sub IsInFilter(ByVal FilterField As String, ByVal AllowedValues As Object)
        Dim filter As String, i As Integer
        If IsArray(AllowedValues) Then
            For i = LBound(AllowedValues) To UBound(AllowedValues)
                ' The allowed values become an OR chain of equality tests, each value in
                ' apostrophes.
                filter = filter & FilterField & " = '" & AllowedValues(i) & "'"
                If Not UBound(AllowedValues) = i Then filter = filter & " OR "
            Next i
            ' A new filter is set as is, but an existing filter is kept and narrowed with AND. A
            ' non-array AllowedValues leaves the filter untouched.
            If CStr(rstData.Filter) = CStr(FilterGroupEnum.adFilterNone) Then
                rstData.Filter = filter
            Else
                rstData.Filter = rstData.Filter & " AND (" & filter & ")"
            End If
        End If
    End Sub

End Class
