' Report-administration helpers that keep a report's template file, cube file and union sub-report
' entries in step when the report is renamed. They also build add-in call strings, fetch report
' SQL and lists, build a local OLAP cube from a report's dimensions, levels and measures and
' register an OLAP connection and container for it, and retarget or refresh cube connections
' inside Excel workbooks. Shared state comes from globals: GSesh holds session settings such as
' AbsolutePathing and the default template and cube folders, GData runs SQL, and GLOB.AXLentAdmin
' supplies labels and named errors. Failures and user cancellations are signalled by raising those
' named errors rather than by return codes. GenerateCube finishes by calling CreateOLAPContainer,
' and the rename routines rely on IsTemplateUsedByOtherReports and UserSpecifyNewTemplate.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms
Imports PLLIB
Imports ADODB
Imports PLPLUGC
Imports GALVALIO
Imports Microsoft.Office.Interop.Excel


Module modIxsaNixReport

    Public Const MAX_AALOWED_CUBE_OBJECT_NAME = 24

    'Others
    Public Const PICKLIST_LOOP_CAT_IDENTIFIER As String = "<-LOOP->"
    Public Const PICKLIST_LOOP_SRV_IDENTIFIER As String = "<-SERVLOOP->"
    ''' <summary>
    ''' Counts reports other than ThisRepID whose output_template equals TemplateName exactly, as
    ''' stored text. A short file name therefore does not match a stored full path to the same file.
    ''' The result is True when at least one other report shares the name.
    ''' </summary>
    Public Function IsTemplateUsedByOtherReports(ByVal ThisRepID As Integer, ByVal TemplateName As String) As Boolean
        Dim strSQL As String
        Dim intMatches As Integer

        ' Doubles single quotes so the name can sit inside the SQL string literal; for example
        ' O'Hara.xlsx becomes 'O''Hara.xlsx'.
        If InStr(TemplateName, "'") <> 0 Then TemplateName = Replace(TemplateName, "'", "''")
        strSQL = "SELECT COUNT(*) FROM [report] WHERE id <> " & ThisRepID & " AND output_template = '" & TemplateName & "'"
        intMatches = GData.GetDataValue(strSQL)
        IsTemplateUsedByOtherReports = (intMatches > 0)
    End Function


    ''' <summary>
    ''' Offers to rename a report's template file after the report is renamed. The user can copy the
    ''' file to a new name and delete the old one, keep the original, or copy it and keep both. The
    ''' chosen stored name is written back into EditDetails("output_template"). Nothing happens when
    ''' the report has no template in the edits.
    ''' </summary>
    Public Sub SyncReportNameandTemplate(ByRef EditDetails As Collection, ByVal NewRepName As String)

        Dim NewTemplate As String
        Dim strOldTemplate As String
        Dim strOrigTemplate As String
        Dim strNewTemplate, strShortName As String
        Dim intPos As Integer
        Dim Ans As Integer

        If gblnTracing Then TraceLogMsg("SyncReportNameandTemplate", "CALL ROUTINE")

        Dim bKeepOrigTemplate As Boolean
        Dim strOldTemplateShortName As String
        Dim strExtension As String

        If IsInEditsCollection(EditDetails, "output_template") Then
            strOldTemplate = MapNull(EditDetails("output_template").value, "")
        Else
            strOldTemplate = ""
        End If

        ' Keeps the value exactly as stored, because the later "used by other reports" check must
        ' compare against the stored form, not the full path built below.
        strOrigTemplate = strOldTemplate


        If strOldTemplate > "" Then

            ' Under AbsolutePathing the stored value is only a file name, so it is prefixed with
            ' the default template folder for the file operations; the two are joined directly,
            ' with no separator added.
            If CBool(GSesh.Item("AbsolutePathing")) Then strOldTemplate = GSesh.Item("DefaultTemplatePAth") & strOldTemplate

            ' strOldTemplateShortName receives the file name and strShortName the part used below
            ' as a folder prefix for the new file.
            strOldTemplateShortName = StripFileFromPath(strOldTemplate)
            strShortName = StripPathFromFile(strOldTemplate)

            ' Splits off the extension at the last dot. For "Sales.xlsx" the reversed text has its
            ' dot at 5, so intPos = 10 - 5 + 1 = 6, the extension is "xlsx" and the name is
            ' "Sales". With no dot the extension stays empty, and the new name ends in a bare ".".
            intPos = InStr(StrReverse(strOldTemplateShortName), ".")
            If intPos > 0 Then
                intPos = Len(strOldTemplateShortName) - intPos + 1
                strExtension = Mid(strOldTemplateShortName, intPos + 1)
                strOldTemplateShortName = Left(strOldTemplateShortName, intPos - 1)
            End If

            With GLOB.AXLentAdmin
                ' The option selector returns 1, 2 or 3 for the three prompts, and -1 when the
                ' user cancels.
                Ans = modOptionSelector.UserSelectOption(New Integer() {1, 2, 3}, New String() {.GetLabel("PROMPT_TEMPLATE_NEW_AND_DEL_OLD"), .GetLabel("PROMPT_TEMPLATE_KEEP_ORIG"), .GetLabel("PROMPT_TEMPLATE_NEW_AND_KEEP_OLD")}, .GetLabel("HEAD_PROMPT_TEMPLATE"))
            End With
            Select Case Ans
                Case 1 'Take new name for the template, and delete the previous template
                    ' The new file keeps the old folder and extension but takes the report's new
                    ' name. The flag set here makes the old file eligible for deletion after the
                    ' copy.
                    strNewTemplate = strShortName & NewRepName & "." & strExtension
                    strOldTemplateShortName = NewRepName & "." & strExtension

                    bKeepOrigTemplate = True

                Case 2 'Keep the original template
                    strNewTemplate = strOldTemplate
                    bKeepOrigTemplate = False 'Already in the right template.

                Case 3 'Take new name for the template, and keep the previous template
                    strNewTemplate = strShortName & NewRepName & "." & strExtension
                    strOldTemplateShortName = NewRepName & "." & strExtension

                    bKeepOrigTemplate = False


                ' Raising the cancel error ends the routine here, so EditDetails is left
                ' unchanged.
                Case -1 'Cancel
                    GLOB.AXLentAdmin.Errors("USER_CANCELLED_OPTION_SELECT").RaiseMe()
            End Select

            ' When the original is kept, the new and old paths are equal and no file work is
            ' needed.
            If strNewTemplate <> strOldTemplate Then


                'Produce a File Name
                Do Until Not (DoesFileExist(strNewTemplate))
                    ' Repeats while the proposed file already exists. Whatever the user types
                    ' becomes the complete file name, extension included, in the same folder. A
                    ' cancelled prompt raises an error that ends the loop and the routine.
                    strOldTemplateShortName = UserSpecifyNewTemplate(strOldTemplateShortName)
                    strNewTemplate = strShortName & strOldTemplateShortName
                Loop

                ' The old file is copied, not moved, so it stays in place until the optional
                ' deletion step below.
                If DoesFileExist(strOldTemplate) Then
                    If gblnTracing Then TraceLogMsg("FileCopy :" & strOldTemplate & " : " & strNewTemplate)
                    FileCopyRepeatAttempts(strOldTemplate, strNewTemplate)
                    If gblnTracing Then TraceLogMsg("FileCopied :" & strOldTemplate & " : " & strNewTemplate)

                    ' AbsolutePathing stores only the file name, because the folder is supplied
                    ' from the session setting when the template is used.
                    If CBool(GSesh.Item("AbsolutePathing")) Then
                        EditDetails.Item("output_template").value = strOldTemplateShortName
                    Else
                        EditDetails.Item("output_template").value = strNewTemplate
                    End If


                Else
                    'The vBA file was not there - raise a message box

                    With GLOB.AXLentAdmin
                        ' The old template file is missing, so the user either clears the report's
                        ' template or keeps the new name even though no file is behind it.
                        Ans = modOptionSelector.UserSelectOption(New Integer() {1, 2}, New String() {.GetLabel("PROMPT_TEMPLATE_CLEAR_OUTPUT"), .GetLabel("PROMPT_TEMPLATE_KEEP_NON_EXIST")}, .GetLabel("HEAD_PROMPT_TEMPLATE_MISSING"), .GetLabel("HEAD_PROMPT_TEMPLATE_MISSING_ACTION"))
                    End With
                    Select Case Ans
                        Case 1
                            EditDetails.Item("output_template").value = ""
                            'Clear the output_template
                        Case 2
                            If CBool(GSesh.Item("AbsolutePathing")) Then
                                EditDetails.Item("output_template").value = strOldTemplateShortName
                            Else
                                EditDetails.Item("output_template").value = strNewTemplate
                            End If
                    End Select
                End If
                ' Deletion happens only for option 1 and only when no other report stores the same
                ' original template value. The file must also still exist, which it does not in
                ' the missing-file branch.
                If bKeepOrigTemplate Then
                    If Not IsTemplateUsedByOtherReports(CInt(EditDetails.Item("id").value), strOrigTemplate) Then
                        If DoesFileExist(strOldTemplate) Then
                            If gblnTracing Then TraceLogMsg("Deleting " & strOldTemplate)
                            Kill(strOldTemplate)
                            If gblnTracing Then TraceLogMsg("Deleted " & strOldTemplate)
                        End If
                    End If
                End If

            End If
        End If
        If gblnTracing Then TraceLogMsg("Out SyncReportNameandTemplate", "CALL ROUTINE")

    End Sub


    ''' <summary>
    ''' Renames a report's cube file setting to "&lt;NewRepName&gt;.cub". It does nothing when
    ''' cube_file is not among the edits. An empty value simply receives the new name. Otherwise the
    ''' old and new names are resolved against the stored folder, or the default cube folder when
    ''' there is none. The setting is rewritten only when neither file exists on disk, so files on
    ''' disk are never renamed here. The stored value keeps its original style: a full path if a
    ''' folder was given, a bare name if not.
    ''' </summary>
    Public Sub SyncReportNameandCubFile(ByRef EditDetails As Collection, ByVal NewRepName As String)

        Dim NewTemplate As String
        Dim strOldTemplate As String
        Dim strNewTemplate, strOldTemplateShortName As String
        Dim strNewShortName As String
        Dim intPos As Integer
        Dim Ans As Integer

        If IsInEditsCollection(EditDetails, "cube_file") Then
            strOldTemplate = MapNull(EditDetails.Item("cube_file").value, "")
        Else
            strOldTemplate = ""
            Exit Sub
        End If
        Dim strPath As String
        Dim bAbsCUB As Boolean
        strNewTemplate = strOldTemplate
        strNewTemplate = NewRepName & ".cub"
        If strOldTemplate > "" Then


            strOldTemplateShortName = StripFileFromPath(strOldTemplate)
            strPath = StripPathFromFile(strOldTemplate)
            ' A folder part of just "\" counts as no folder, so such values are treated as names
            ' relative to the default cube folder.
            If strPath = "\" Then strPath = ""

            If Not strPath > "" Then
                strOldTemplate = WrapPath(GSesh.Item("DefaultCubeFilePath")) & strOldTemplateShortName
                strNewShortName = strNewTemplate
                strNewTemplate = WrapPath(GSesh.Item("DefaultCubeFilePath")) & strNewTemplate
                bAbsCUB = False
            Else
                strOldTemplate = WrapPath(strPath) & strOldTemplateShortName
                strNewShortName = strNewTemplate
                strNewTemplate = WrapPath(strPath) & strNewTemplate
                bAbsCUB = True
            End If

            intPos = InStr(StrReverse(strOldTemplateShortName), ".")
            If intPos > 0 Then
                intPos = Len(strOldTemplateShortName) - intPos + 1
                strOldTemplateShortName = Left(strOldTemplateShortName, intPos - 1)
            End If
            ' An existing old cube file leaves the setting as it is; so does a file that already
            ' has the new name.
            If DoesFileExist(strOldTemplate) Then Exit Sub
            If DoesFileExist(strNewTemplate) Then Exit Sub

            If bAbsCUB Then
                EditDetails.Item("cube_file").value = strNewTemplate
            Else
                EditDetails.Item("cube_file").value = strNewShortName
            End If
        Else
            EditDetails.Item("cube_file").value = strNewTemplate
        End If

    End Sub

    ''' <summary>
    ''' Keeps the name of report entities of type 9 that refer to this report in step with the
    ''' report's new name. The update runs only when the count finds at least one such row.
    ''' </summary>
    Public Sub SyncReportNameandUnionSubReports(ByRef ReportID As Integer, ByVal NewRepName As String)

        Dim strSQL As String
        Dim intMatches As Integer

        If gblnTracing Then TraceLogMsg("In SyncReportNameandUnionSubReports", "CALL ROUTINE")
        strSQL = "SELECT COUNT(*) FROM [report_entity] WHERE entity_id  = " & ReportID & " AND report_entity_type_id  = " & 9 & ""
        intMatches = GData.GetDataValue(strSQL)
        If intMatches > 0 Then
            ' The new name is passed through CleanVarSQL before being placed between quotes in the
            ' UPDATE.
            NewRepName = CleanVarSQL(NewRepName)
            strSQL = "UPDATE [report_entity] SET name = '" & NewRepName & "' WHERE entity_id = " & ReportID & " AND report_entity_type_id  = " & 9 & ""
            GData.GetDataRecordset(strSQL)
        End If
        If gblnTracing Then TraceLogMsg("Out SyncReportNameandUnionSubReports", "CALL ROUTINE")


    End Sub

    ''' <summary>
    ''' Asks the user for a replacement template file name, with OldName pre-filled in the input
    ''' box. The first element of the returned array becomes the result. A non-array result means
    ''' the user cancelled, and the routine then raises USER_CANCELLED_IN_COPY instead of returning,
    ''' which is how the file-name loop in SyncReportNameandTemplate is left on cancel.
    ''' </summary>
    Public Function UserSpecifyNewTemplate(ByVal OldName As String) As String
        Dim ThisLU As IBrowsable = Nothing
        Dim KeyVal As Object

        KeyVal = UserSelectMultiple(ThisLU, False, modPLGUI.enumSelectMode.eLookupKeyFromNewInput, GLOB.AXLentAdmin.GetLabel("PROMPT_TEMPLATE_ALREADY_EXISTS"), , , , , OldName, New Object() {5500, 300}, "[Null]", , , -1, -1, "Name")

        If IsArray(KeyVal) Then
            UserSpecifyNewTemplate = KeyVal(LBound(KeyVal))
        Else
            GLOB.AXLentAdmin.Errors("USER_CANCELLED_IN_COPY").RaiseMe()
        End If
    End Function
    ''' <summary>
    ''' Sets ParentForm through late binding. Resume Next makes objects without a settable
    ''' ParentForm property pass through without an error.
    ''' </summary>
    Private Sub TrySetParentForm(ByVal oWiz As Object, ByRef ParentForm As System.Windows.Forms.Form)
        On Error Resume Next
        oWiz.ParentForm = ParentForm
    End Sub

    ''' <summary>
    ''' Lets the user pick one of the report's add-in calls, or add a new one, and edit its
    ''' parameters. AddInMirror is a 2-D array whose row 0 holds the call strings. Its first column
    ''' stands for "Add New". The chosen call becomes PersistString. Calls before it are joined with
    ''' ";" into PreCallString and calls after it into PostCallString, so the full list can be
    ''' rebuilt around the edited call.
    ''' </summary>
    Public Sub UserFunctionWizard(ByRef oBrowseRep As IBrowsable, ByRef ParentForm As System.Windows.Forms.Form, ByRef EditControl As TextBox)
        'Make some reference to the Report

        Dim ThisReport As CXLentReport
        Dim ThisAddin As CDescribedMacro
        ThisReport = oBrowseRep

        Dim AddInMirror As Object = ThisReport.AddinCallArray()
        Dim PersistCallString As String
        Dim PreCallString As String
        Dim PostCallString As String
        Dim CLSUID As String
        Dim SetPopup As Boolean
        Dim ATT As frmIxsaNixAdmin
        Dim iDX, iDY As Integer
        Dim NextStr As Object
        Dim x As Object
        Dim oAXWrapper As String
        Dim bUsingAX As Boolean
        Dim Dynamic As IBrowsable

        Dim LastItem As Object

        ' With only the "Add New" column present there is nothing to choose from, so the popup is
        ' skipped and the add-new entry (index 0) is taken.
        If UBound(AddInMirror, 2) - LBound(AddInMirror, 2) + 1 = 1 Then
            LastItem = New Object() {0, "Add New"}
        Else

            LastItem = GetSelectedPopup(AddInMirror, True, GLOB.AXLentAdmin.GetLabel("OBJ_ADD_IN_FUNC"), ParentForm, ParentForm.Handle.ToInt32)

        End If


        ' A Nothing selection means the popup was dismissed, so nothing is changed.
        If IsNothing(LastItem(LBound(LastItem))) Then Exit Sub
        'Bring up a pop-up to allow the customer to pick their Add-In

        'Extract the PersistString from Sub-Array 1 of the User's Chosen Array
        If LastItem(LBound(LastItem)) = LBound(AddInMirror, 2) Then
            SetPopup = True
        End If

        PersistCallString = String.Empty
        PostCallString = String.Empty

        ' Worked example with columns 0 to 3 (0 is "Add New") and column 2 chosen: c1 goes to Pre,
        ' c2 becomes the persisted call and c3 goes to Post. The separators added below then give
        ' Pre "c1;" and Post ";c3".
        For iDY = LBound(AddInMirror, 2) + 1 To UBound(AddInMirror, 2)
            If LastItem(LBound(LastItem)) = iDY Then
                PersistCallString = AddInMirror(0, iDY)
            ElseIf iDY < LastItem(LBound(LastItem)) Then
                If PreCallString > "" Then PreCallString = PreCallString & ";"
                PreCallString = PreCallString & AddInMirror(0, iDY)
            ElseIf iDY > LastItem(LBound(LastItem)) Then
                If PostCallString > "" Then PostCallString = PostCallString & ";"
                PostCallString = PostCallString & AddInMirror(0, iDY)

            End If

        Next

        If PreCallString > "" Then PreCallString = PreCallString & ";"
        If PostCallString > "" Then PostCallString = ";" & PostCallString
        ' Drops a trailing ";" left by an empty call string at the end of the list.
        If Right(PostCallString, 1) = ";" Then PostCallString = Left(PostCallString, Len(PostCallString) - 1)
        ' A leading "~" marks the call for the add-in speed-up character; the marker is removed
        ' before the call is edited.
        If Left(PersistCallString, 1) = "~" Then
            bUsingAX = True
            PersistCallString = Mid(PersistCallString, 2)
        Else
            bUsingAX = False
        End If


        TryCast(ParentForm, frmIxsaNixAdmin)?.status("User Selecting Building Add-In Call", False, False, False)
        ThisAddin = New CDescribedMacro
        Dynamic = ThisAddin


        ' The parent is passed to the add-in object only when the caller is the admin form,
        ' matched by its Name.
        If ParentForm.Name = "frmIxsaNixAdmin" Then TrySetParentForm(ThisAddin, ParentForm)

        If bUsingAX = True Then ThisAddin.UseAddInSpeedUpChar = True

        ' Each third-party entry supplies a DLL file name in its first column, registered without
        ' ".DLL" and uppercased, and a second value passed on to AddPlugInModule.
        x = Get3rdPartyAddIns()
        If IsArray(x) Then
            For iDY = LBound(x) To UBound(x)
                'Other dll's
                oAXWrapper = UCase(x(iDY, LBound(x, 2)))
                oAXWrapper = Replace(oAXWrapper, ".DLL", "")
                ThisAddin.AddPlugInModule(oAXWrapper, x(iDY, LBound(x, 2) + 1))
            Next

        End If
        ' For "Add New" the user picks a plug-in module and the new call is appended after all
        ' existing ones. Example with existing c1 and c2: Post was ";c1;c2", so Pre becomes
        ' "c1;c2;" once the leading ";" is removed, and Post becomes empty. An empty pick abandons
        ' the wizard.
        If SetPopup Then
            NextStr = ThisAddin.UserSelectPlugInModule(mdiMain)
            PersistCallString = NextStr
            PreCallString = PreCallString & PostCallString & ";"
            If Left(PreCallString, 1) = ";" Then PreCallString = Mid(PreCallString, 2)
            PostCallString = ""

            If PersistCallString = "" Then Exit Sub

        End If

        With ThisAddin
            .PersistString = PersistCallString
            .PreCallString = PreCallString
            .PostCallString = PostCallString
        End With


        Dynamic.Refresh()
        ATT = goIxsaNixFactory.GetIxsaNixBrowser(Dynamic, frmIxsaNixAdmin.enumModes.ePropertyView, 0, 6100, 6500, GLOB.AXLentAdmin.GetLabel("PROMPT_SPECIFY_ADDIN_PARAMS"), GLOB.AXLentAdmin.GetLabel("OBJ_ADD_IN_FUNC"))


        ATT.RootNodeAsVariant = ThisAddin
        ' A newly added call is marked as changed, because the user may accept it without touching
        ' any parameter.
        ATT.MyDataChanged = SetPopup
        ATT.HideMenuCompletely()

        ATT.InstantiatingForm = ParentForm
        ATT.ModalShow(ParentForm, EditControl)
        ATT = Nothing

        ThisReport = Nothing


        TryCast(ParentForm, frmIxsaNixAdmin)?.status("", False, False, False)

    End Sub

    ''' <summary>
    ''' Returns the stored source text of expression ExptrID. A missing row raises
    ''' MISSING_EXPRESSION with the id as its argument.
    ''' </summary>
    Public Function GetExpressionSource(ByVal ExptrID As Integer) As String
        Dim strSQL As String
        Dim vntResult As Object

        strSQL = "SELECT [source] FROM [expression] WHERE id = " & ExptrID
        vntResult = GData.GetDataValue(strSQL)
        If IsNothing(vntResult) Then
            GLOB.AXLentAdmin.Errors("MISSING_EXPRESSION").RaiseMe(New Object() {CStr(ExptrID)})
            Return ""
        Else
            GetExpressionSource = CStr(vntResult)
        End If

    End Function

    ''' <summary>
    ''' Asks whether a report's template should be deleted and returns True only when all three
    ''' conditions hold: the user chose delete, no other report stores the same template value, and
    ''' the file exists. The file itself is not deleted here, and a cancel raises
    ''' USER_CANCELLED_OPTION_SELECT.
    ''' </summary>
    Public Function ShouldDeleteTemplate(ByVal RepID As Integer, ByVal TemplateName As String) As Boolean
        Dim strPath As String
        Dim strFile As String
        Dim strFileAndPath As String
        Dim intResult As Integer

        ShouldDeleteTemplate = False
        If TemplateName > "" Then
            With GLOB.AXLentAdmin
                ' Under AbsolutePathing the stored value is joined whole to the default template
                ' folder; otherwise it is split into folder and file and rejoined, so both
                ' branches produce a full path.
                If CBool(GSesh.Item("AbsolutePathing")) Then
                    strFile = TemplateName
                    strPath = CStr(GSesh.Item("DefaultTemplatePath"))
                Else
                    strFile = StripFileFromPath(TemplateName)
                    strPath = StripPathFromFile(TemplateName)
                End If

                intResult = modOptionSelector.UserSelectOption(New Integer() {1, 2}, New String() {.GetLabel("PROMPT_TEMPLATE_DELETE"), .GetLabel("PROMPT_TEMPLATE_RETAIN")}, .GetLabel("HEAD_PROMPT_TEMPLATE_RETAIN_DELETE"))
                Select Case intResult
                    Case 1

                        If Not IsTemplateUsedByOtherReports(RepID, TemplateName) Then
                            strFileAndPath = strPath & strFile
                            If DoesFileExist(strFileAndPath) Then ShouldDeleteTemplate = True
                        End If

                    Case -1 'User Cancelled
                        GLOB.AXLentAdmin.Errors("USER_CANCELLED_OPTION_SELECT").RaiseMe()
                End Select
            End With

        End If
    End Function

    ''' <summary>
    ''' Produces a report's SQL by loading a fresh report browser, seeking RepID and delegating to
    ''' its GetSQL with all options passed through. The hidden-reports override is set before
    ''' Refresh so hidden reports can also be found. ThisClauseOnly defaults to "SQL"; GenerateCube
    ''' uses "WHERE" to get only the filter clause.
    ''' </summary>
    Public Function GetReportSQL(ByVal RepID As Integer, _
        Optional ByVal LimitRows As Integer = -1, _
        Optional ByVal DateFormat As String = "", _
        Optional ByVal DateDelimiter As String = "", _
        Optional ByVal ThisClauseOnly As String = "SQL", _
        Optional ByVal SubstituteParams As Boolean = False, _
        Optional ByVal ParamVals As Object = Nothing, _
        Optional ByVal MatchParamIdentifiers As Boolean = True) As String

        Dim R As IBrowsable
        R = New CXLentReport
        XCast.CastXReport(R).OverRideHiddenReportsFlag = True
        With R
            .Refresh()
            .SSeek(RepID)
            GetReportSQL = XCast.CastXReport(R).GetSQL(LimitRows, DateFormat, DateDelimiter, ThisClauseOnly, SubstituteParams, ParamVals, MatchParamIdentifiers)
        End With
        R = Nothing
    End Function

    ''' <summary>
    ''' Shows a pick list of reports whose consolidator value equals RepType and returns the
    ''' selector's result. The title differs for sub-query reports. When no report of that type
    ''' exists it raises NO_REPORTS_AVAILABLE, naming the report kind in the message.
    ''' </summary>
    Public Function UserSelectReport(Optional ByRef ParentForm As Object = Nothing, Optional ByVal RepType As CXLentGroup.enumReportTypes = CXLentGroup.enumReportTypes.eNormalReport, Optional ByVal BringToFrontForVistaProblem As Boolean = False) As Object
        Dim ThisLU As IBrowsable
        Dim ThisLUReport As CXLentReport

        ThisLU = New CXLentReport
        ThisLUReport = ThisLU
        ThisLUReport.Filter_Renamed = "consolidator = " & CStr(RepType)
        ThisLU.Refresh()

        Dim RetObj As Object

        If Not ThisLU.NoData Then
            With GLOB.AXLentAdmin
                RetObj = UserSelectMultiple(ThisLU, True, modPLGUI.enumSelectMode.eLookupKey, IIf(RepType = CXLentGroup.enumReportTypes.eSubQueryReport, .GetLabel("SELECT_REPORT_SUB"), .GetLabel("SELECT_REPORT")), , , ParentForm, 0, , New Object() {6000, 4000}, "[Null]", , , -1, -1, "Name", False, BringToFrontForVistaProblem)
            End With
            UserSelectReport = RetObj
        Else
            With GLOB.AXLentAdmin
                ' Switch yields the label for the consolidation, sub-query or normal report kind,
                ' and Nothing for any other type.
                .Errors("NO_REPORTS_AVAILABLE").RaiseMe(New Object() {Switch(RepType = CXLentGroup.enumReportTypes.eConsolidationReport, .GetLabel("OBJ_DATALESS_REPORTS"), RepType = CXLentGroup.enumReportTypes.eSubQueryReport, .GetLabel("OBJ_SUBQUERY_REPORTS"), RepType = CXLentGroup.enumReportTypes.eNormalReport, .GetLabel("OBJ_NORMAL_REPORTS"))})
            End With
        End If

        ThisLU = Nothing
    End Function

    ''' <summary>
    ''' Returns one column of the report table, ordered by name, as a 1-D array. FieldName is
    ''' inserted into the SELECT as given. The consolidation type, which is also the default,
    ''' applies no filter at all, so every report is included. Any other type filters on
    ''' consolidator.
    ''' </summary>
    Public Function GetReportsArray(ByVal FieldName As String, Optional ByVal RepType As CXLentGroup.enumReportTypes = CXLentGroup.enumReportTypes.eConsolidationReport) As Object
        Dim strSQl As String
        Dim oRS As Object


        strSQl = "SELECT " & FieldName & " FROM report "

        If RepType <> CXLentGroup.enumReportTypes.eConsolidationReport Then
            strSQl = strSQl & " WHERE consolidator = " & RepType & " "
        End If

        strSQl = strSQl & "ORDER BY name"

        oRS = GData.GetDataArray(strSQl)
        ' GetDataArray returns a 2-D array; it is flattened so callers get one value per report.
        If Not IsNothing(oRS) Then oRS = Array2DTo1D(oRS)
        GetReportsArray = oRS
    End Function

    ''' <summary>
    ''' Loads a report browser positioned on the given id. The hidden-reports override is set first
    ''' so hidden reports are also reachable.
    ''' </summary>
    Public Function GetReport(ByVal ID As Integer) As CXLentReport
        Dim R As IBrowsable

        R = New CXLentReport()
        With XCast.CastXReport(R)
            .OverRideHiddenReportsFlag = True
        End With
        With R
            .Refresh()
            .SSeek(ID)
        End With
        GetReport = R
        R = Nothing
    End Function

    Public Function GetExcelFormulae(ByRef Report As IBrowsable) As Object
    End Function

    ''' <summary>
    ''' Doubles single quotes for SQL use, except in values that start like ODBC escape literals
    ''' ("{d '", "{t '" or "{ts '"). The quotes in those belong to the escape syntax and must stay
    ''' single.
    ''' </summary>
    Public Function ReplaceSingleQuotes(ByVal value As Object) As Object
        'REPLACE ALL ' IN THE STRING to avoid SQL Errs

        If value Like Left("{d 'YYYY-MM-DD'}", 4) & "*" Or _
           value Like Left("{t 'hh:mm:ss'}", 4) & "*" Or _
           value Like Left("{ts 'YYYY-MM-DD hh:mm:ss'}", 5) & "*" _
        Then
            'Leave Alone
        Else
            value = Replace(value, "'", "''")
        End If
        Return value
    End Function

    ''' <summary>
    ''' Counts the pivot tables in every worksheet that have SaveData switched on. Unless
    ''' GetCountOnly is set, it also switches SaveData off on each of them. The count is returned
    ''' either way, so a caller can check first and clear later.
    ''' </summary>
    Public Function ClearSaveOnPivotTables(ByRef TheBook As Object, ByVal GetCountOnly As Boolean) As Integer
        Dim WS As Object
        Dim PT As Object

        For Each WS In TheBook.Worksheets

            For Each PT In WS.PivotTables

                If PT.SaveData = True Then
                    ClearSaveOnPivotTables += 1
                    If Not GetCountOnly Then PT.SaveData = False
                End If

            Next

        Next


    End Function

    Public Function GetReportTemplateSize(ByVal ID As Integer) As Integer
        'RETURNS -1 IF FILE NOT FOUND, 0 IF NO TEMPLATE DEFINED

        Dim oTR As CXLentReport
        Dim FilePath As String

        ' Empty, null and blank stored values all become "" and fall into the 0 result.
        FilePath = Trim(MapNull(GData.GetDataValue("SELECT output_template FROM report WHERE id = " & ID), ""))

        ' Under AbsolutePathing only the file name of the stored value is kept, and it is joined
        ' to the default template folder.
        If GSesh.Item("AbsolutePathing") And FilePath > "" Then
            FilePath = GSesh.Item("DefaultTemplatePath") & StripFileFromPath(FilePath)
        End If

        If FilePath > "" Then
            If DoesFileExist(FilePath) Then
                GetReportTemplateSize = CInt(FileLen(FilePath))
            Else
                GetReportTemplateSize = -1
            End If

        Else
            GetReportTemplateSize = 0
        End If
    End Function
    ''' <summary>
    ''' Builds a local cube file from a report. It resolves the cube path and creates its folder if
    ''' needed, then loads dimensions, levels, measures and the container's expressions. From these
    ''' it composes the CREATE CUBE statement, an INSERT INTO with PASSTHROUGH over the container's
    ''' FROM clause and the report's WHERE clause, and a row-count query. CCubeGenerator builds the
    ''' cube, and its failure flags are turned into named errors. On success the refresh stamp is
    ''' updated and CreateOLAPContainer registers the cube. Any error goes to the local handler,
    ''' which logs or shows it and leaves the result False.
    ''' </summary>
    Public Function GenerateCube(ByVal objReport As CXLentReport, ByVal oShellInfo As CShellUIInfo) As Boolean
        Dim strCubFile As String
        Dim strCubeDefName As String
        Dim strInsertInto As String
        Dim strSelectStatement As String
        Dim strDimensions As String
        Dim strMeasures As String
        Dim strMeasureDefinitions As String
        Dim strExpress As String
        Dim strSTatement As String
        Dim strSQL As String

        'FOR LOOPS
        Dim strServers As String
        Dim strServerDimension As String
        Dim strServersInSQL As String
        Dim strCatalogDimension As String
        Dim strCatalogsInSQL As String

        Dim strLevelDimension As String
        Dim strLevelsInSQL As String
        Dim strColumnName As String
        Dim strDimensionNames As String
        Dim strSQLdefinitions As String
        Dim strMeasureSQLdefinitions As String

        Dim strMeasure As String
        Dim strMeasureOperator As String

        Dim strFromClause As String
        Dim strWhereClause As String
        Dim oConTyp As CXLentConTyp


        Dim oContainer As CXLentContainer
        Dim oCon As CXLentCon
        Dim lngType As Integer

        Dim R As New CXLentRptEntity
        Dim Rptr As CXLentRptEntity

        Dim oDims As IBrowsable
        Dim oLevels As IBrowsable
        Dim RI As New CXLentRptEntityGrp
        Dim mRIDims As New CXLentRptEntityGrp
        Dim mRIDimLevels As New CXLentRptEntityGrp

        Dim oMeas As IBrowsable
        Dim RIMeas As CXLentRptEntityGrp

        Dim oExprs As IBrowsable
        Dim oExpTrR As New CXLentExpr

        Dim strTemp As String
        Dim strDSNM As String
        Dim intPos As Integer

        Dim varSources As Object
        Dim x As Short

        Dim bAttemptFolderCreation As Boolean
        Dim strErr As String


        On Error GoTo GenerateCubeERR
        GenerateCube = False

        With CType(objReport, IBrowsable)
            'Sort out the CUBE file and default
            strCubFile = MapNull(.RawData.Fields("cube_file"), "")
            strDSNM = strCubFile


            ' A cube_file value without a real folder is placed in the default cube folder. Either
            ' way, strServerDimension records "@CUBEPATH@\" followed by the value exactly as
            ' stored.
            If Trim(Replace(StripPathFromFile(strCubFile), "\", "")) <= "" Then

                strTemp = WrapPath(GSesh.Item("DefaultCubeFilePath"))
                strCubFile = strTemp & strCubFile
                strServerDimension = "@CUBEPATH@\" & strDSNM
            Else
                strTemp = WrapPath(StripPathFromFile(strCubFile))

                strCubFile = strCubFile
                strServerDimension = "@CUBEPATH@\" & strDSNM

            End If
            ' Dir returns an empty string for a folder that does not exist, so creation is
            ' attempted only then.
            If Dir(strTemp, vbDirectory) <= "" Then
                bAttemptFolderCreation = True
            End If

            If bAttemptFolderCreation Then
                ' Resume Next captures a failure from CreateFolderRecursive. Handling is switched
                ' off before raising CUBE_FOLDER_NOT_EXIST, so that error propagates to the caller
                ' instead of re-entering the local handler.
                On Error Resume Next 'Attempt to create the folder
                CreateFolderRecursive(strTemp)
                If Err.Number <> 0 Then
                    strErr = Err.Description
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("CUBE_FOLDER_NOT_EXIST").RaiseMe(New Object() {strTemp, strErr})
                Else
                    On Error GoTo GenerateCubeERR
                End If

            End If

            'Get the CONTAINER name from the CUBE_FILE or SERVER ENTRY of the CUBE_containter
            oContainer = CType(objReport, CXLentReport).MyContainer
            oCon = CType(objReport, CXLentReport).MyConnection
            lngType = CType(oCon, CXLentCon).MyConnectionType.ID
        End With

        ' USE AN ENTITY SET UNION FOR THE DIMS AND MEASURES TO PICK UP THREE QUERIES SIMULTANEOUSLY
        With CType(RI, IBrowsable)
            .Parent = CType(objReport, IBrowsable)
            .Refresh()
            .SSeek(13)
            ' GET THE DIMENSIONS

            oDims = .Children
            oDims.Refresh()
        End With

        With CType(mRIDims, IBrowsable)
            .Parent = CType(objReport, IBrowsable)
            mRIDims.IncludeLevels = True
            .Refresh()
            .SSeek(15)

            oLevels = .Children
            oLevels.Refresh()
        End With
        ' R becomes the level browser, so its filter calls below restrict the levels to one
        ' dimension at a time.
        R = oLevels

        With CType(mRIDimLevels, IBrowsable)
            .Parent = CType(objReport, IBrowsable)
            .Refresh()
            .SSeek(14)
            oMeas = .Children
            oMeas.Refresh()
            Rptr = oMeas
        End With

        oExpTrR = CType(oContainer, IBrowsable).Children
        oExprs = oExpTrR
        oExprs.Refresh()


        'The Server Name -------------------------------
        strServersInSQL = oContainer.SourceExpr(CShort(oContainer.MyConnectionType.RawData.Fields("sql_standard_id").Value))

        ' The container's source expression may or may not already start with FROM; the check
        ' guarantees exactly one.
        If UCase(Left(Trim(strServersInSQL), 5)) = "FROM " Then
        Else
            strServersInSQL = " FROM " & strServersInSQL
        End If


        ' An array result carries parameter values and Nothing means there are none. Any other
        ' value is compared with False, and a False result abandons the build before any SQL is
        ' composed.
        varSources = objReport.GetParamValues(oShellInfo, ParamStackString(GetReportParameterCount(CType(objReport, IBrowsable).ID)))


        'Provide parameter User Entry here
        If IsNothing(varSources) Or IsArray(varSources) = True Then
        Else
            If varSources = False Then Return False
        End If


        ' Only the report's WHERE clause is taken, with parameters substituted when an array of
        ' values was supplied.
        strWhereClause = objReport.GetSQL(-1, CType(oCon, CXLentCon).DateFormatMask, CType(oCon, CXLentCon).DateDelimiter, "WHERE", IsArray(varSources), varSources, True)


        If strWhereClause > "" Then strWhereClause = " WHERE " & strWhereClause

        ' For each dimension this appends "DIMENSION [name]", plus TYPE TIME for dimension_type 1,
        ' then "LEVEL [All] TYPE ALL" and one LEVEL per level row. The INSERT column names and the
        ' SELECT expressions are appended in the same step, so their order always matches.
        ' Example: dimension Product with levels Group and Item gives columns [Product].[Group]
        ' and [Product].[Item], in that order.
        While Not oDims.EOF
            'Get the dimension each 'branch' at 1 and for each further item in the hierarchy go inside
            'Get the hierarchy [PRODUCT].[CURRENT PRODUCT].[GROUP]
            'to start with need the OLAP FROM clause to say    [PRODUCT] AS [PRODUTS BY CURRENT PRODUCT], [CURRENT PRODUCT] AS [CURRENT PRODUCT], [GROUP] AS [FILTERED GROUP]


            'to fini need full lists  DIMENSION .... OK Done
            'and DIMENSION <name> for each level of each dimension OK Done


            strDimensions = strDimensions & IIf(strDimensions = "", "DIMENSION ", ", DIMENSION ") & "[" & oDims.Name & "]"
            If oDims.RawData.Fields("dimension_type").Value = 1 Then
                strDimensions = strDimensions & " TYPE TIME"
            End If
            strColumnName = "LEVEL [All] TYPE ALL"
            ' Do for each level
            R.IsInFilter("dimension_id", oDims.ID)
            oLevels.RawData.Sort = "level"


            While Not oLevels.EOF

                ' A time dimension adds one column per level row named just [dimension], fed by
                ' that level's expression. Its time_part is split on "|" into levels: "YEAR|MONTH"
                ' gives ", LEVEL [YEAR] TYPE YEAR, LEVEL [MONTH] TYPE MONTH".
                If MapNull(oDims.RawData.Fields("dimension_type"), 0) = 1 Then ' Time dimension
                    strDimensionNames = strDimensionNames & IIf(strDimensionNames = "", "", ", ") & "[" & oDims.Name & "]"
                    'Get expr stored there and put into the cube append to the from clause too
                    oExprs.SSeek(CType(oLevels.RawData.Fields("entity_id").Value, Integer))
                    strSQLdefinitions = strSQLdefinitions & IIf(strSQLdefinitions = "", "", ", ") & oExprs.RawData.Fields("source").Value
                    ' Time LEVEL [<name>] TYPE <GENERAL, CALENDAR, FISCAL> - i.e. must add additional column for the time types such that type = <time part>, level[<name>] type are added to the end
                    Dim arrTime As Object = Split(oLevels.RawData.Fields("time_part").Value, "|")
                    Dim i As Short
                    For i = LBound(arrTime) To UBound(arrTime)
                        strColumnName = strColumnName & ", LEVEL [" & arrTime(i) & "] TYPE " & arrTime(i)
                        strColumnName = strColumnName & vbCrLf
                    Next i
                    strDimensionNames = strDimensionNames & vbCrLf
                    strSQLdefinitions = strSQLdefinitions & vbCrLf
                Else
                    strColumnName = strColumnName & ", LEVEL [" & oLevels.Name & "]"
                    'Get expr stored there and put into the cube append to the from clause too
                    strDimensionNames = strDimensionNames & IIf(strDimensionNames = "", "", ", ") & "[" & oDims.Name & "].[" & oLevels.Name & "]"
                    'Get expression text
                    oExprs.SSeek(CType(oLevels.RawData.Fields("entity_id").Value, Integer))
                    strSQLdefinitions = strSQLdefinitions & IIf(strSQLdefinitions = "", "", ", ") & oExprs.RawData.Fields("source").Value
                    strDimensionNames = strDimensionNames & vbCrLf
                    strSQLdefinitions = strSQLdefinitions & vbCrLf
                    strColumnName = strColumnName & vbCrLf
                End If
                oLevels.MoveNext()

            End While
            strDimensions = strDimensions & ", " & strColumnName


            oLevels.RawData.Filter = ""
            oDims.MoveNext()
            strDimensions = strDimensions & vbCrLf & vbCrLf
        End While
        ' A measure with boolean_or_filter -1 becomes a calculated member whose formula is its
        ' Comparator text. Any other measure uses the measure function, and SUM over a non-numeric
        ' expression raises CUBE_FAILED_DUE_NON_NUMERIC_SUM. Every measure also adds a
        ' Measures.[name] column and its expression source to the SELECT.
        While Not oMeas.EOF
            If MapNull(oMeas.RawData.Fields("boolean_or_filter"), False) = -1 Then
                strMeasureDefinitions = strMeasureDefinitions & IIf(strMeasureDefinitions = "", "COMMAND (CREATE MEMBER CURRENTCUBE.[MEASURES].", ", COMMAND (CREATE MEMBER CURRENTCUBE.[MEASURES].") & "[" & oMeas.Name & "] AS '" & oMeas.RawData.Fields("Comparator").Value & "')"
            Else
                strMeasureDefinitions = strMeasureDefinitions & IIf(strMeasureDefinitions = "", "MEASURE ", ", MEASURE ") & "[" & oMeas.Name & "] FUNCTION " & Rptr.MeasureFunction
                If UCase(Rptr.MeasureFunction) = "SUM" Then
                    If XCast.CastXRptEntity(oMeas).MyExpression.IsNumeric_Renamed = False Then
                        GLOB.AXLentAdmin.Errors("CUBE_FAILED_DUE_NON_NUMERIC_SUM").RaiseMe(New Object() {oMeas.Name})
                    End If
                End If
            End If

            strMeasures = strMeasures & IIf(strMeasures = "", "Measures.", ", Measures.") & "[" & oMeas.Name & "]"

            oExprs.SSeek(CType(oMeas.RawData.Fields("entity_id").Value, Integer))
            strMeasureSQLdefinitions = strMeasureSQLdefinitions & IIf(strMeasureSQLdefinitions = "", "", ", ") & oExprs.RawData.Fields("source").Value

            oMeas.MoveNext()
        End While

        strCubeDefName = "CREATE CUBE [" & CType(objReport, IBrowsable).Name & "]( "

        strCubeDefName = strCubeDefName & vbCrLf & vbCrLf

        strCubeDefName = strCubeDefName & strDimensions & ", " & strMeasureDefinitions & ")"



        strInsertInto = "INSERTINTO=INSERT INTO [" & CType(objReport, IBrowsable).Name & "]( "
        strInsertInto = strInsertInto & vbCrLf & vbCrLf
        strInsertInto = strInsertInto & strDimensionNames
        strInsertInto = strInsertInto & IIf(strDimensionNames <> "" And strMeasures <> "", ", ", "")
        strInsertInto = strInsertInto & strMeasures
        strInsertInto = strInsertInto & ")"
        strInsertInto = strInsertInto & " OPTIONS PASSTHROUGH"


        strSelectStatement = " SELECT " & strSQLdefinitions & IIf(strSQLdefinitions <> "" And strMeasureSQLdefinitions <> "", ", ", "") & strMeasureSQLdefinitions & strServersInSQL & strWhereClause
        ' The row-count query uses the same FROM but no WHERE clause.
        strSQL = "SELECT COUNT(*) " & strServersInSQL

        strInsertInto = strInsertInto & strSelectStatement

        Dim strProvider As String

        strProvider = "MSOLAP"

        Dim strSourceConnection As String
        Dim cubeGeneratorClass As CCubeGenerator

        strSourceConnection = oCon.ConnectionString

        ' The connection's and container's on-connect scripts run before the build.
        oCon.CacheAllConnectionVariables(True)
        oCon.ExecuteOnConnectScript()

        oContainer.ExecuteOnConnectScript()

        ' System variables are substituted in every statement handed to the generator.
        strCubeDefName = SubstituteSysVars(strCubeDefName)
        strInsertInto = SubstituteSysVars(strInsertInto)

        strSelectStatement = SubstituteSysVars(strSelectStatement)
        strSQL = SubstituteSysVars(strSQL)

        cubeGeneratorClass = New CCubeGenerator
        With cubeGeneratorClass
            'ENSURE ANY EMPTY DATE CRITERIA ARE MADE AN ISNULL(DATE_COL,'')<>'' or SOMETHING SO WHERE CLAUSE DOES NOT BUIILD INVALID

            .ConnectionTypeID = lngType
            .Provider = strProvider
            .SourceConnection = strSourceConnection

            .CubeFile = strCubFile
            .CreateStatement = strCubeDefName

            .PopulateStatement = strInsertInto
            .RowCountSQLStatement = strSQL

            .SelectStatement = strSelectStatement
            .Interactive = True

            .UIInfo = oShellInfo


            ' The flags are checked in order after the build, and each RaiseMe jumps to the
            ' handler, so only the first failure found is reported.
            .BuildCube()
            'ASSUMES IF INTERACTIVE, THAT A MSGBOX WAS EMITTED.
            If .NoDataForCube Then
                GLOB.AXLentAdmin.Errors("NO_DATA_FOR_CUBE").RaiseMe()
            ElseIf .NoDataForCubeMeasures Then
                GLOB.AXLentAdmin.Errors("NO_DATA_FOR_CUBE_MEASURES").RaiseMe()
            End If

            ' A container problem is diagnosed by parsing the container. Its trace is reported if
            ' there is one; otherwise the generator's LastError, or a generic error when both are
            ' empty.
            If .CubeFailingContainerProblem Then
                oContainer = CType(objReport.MyContainer, IBrowsable)
                CType(oContainer, IBrowsable).Parent = oContainer.MyConnection
                Dim O As IParseable
                Dim strTrace As String
                O = oContainer
                strTrace = O.Parse
                If strTrace > "" Then
                    GLOB.AXLentAdmin.Errors("CUBE_FAILED_DUE_TO_CONTAINER").RaiseMe(New Object() {strTrace})
                Else
                    If cubeGeneratorClass.LastError > "" Then
                        GLOB.AXLentAdmin.Errors("CUBE_FAILED_BUT_NO_CONTAINER_ERROR").RaiseMe(New Object() {cubeGeneratorClass.LastError})
                    Else
                        GLOB.AXLentAdmin.Errors("CUBE_FAILED_NO_ERROR_AVAILABLE").RaiseMe()
                    End If
                End If
            End If


            ' Interactive runs ask whether to check the expressions. Either answer ends with
            ' USER_CANCELLED, and a yes first parses all of the container's expressions.
            ' Unattended runs raise CUBE_FAIL_EXPRESSION_PROBLEMS instead.
            If .CubeFailingButContainerOK Then

                If Not gblnUnattendedExec Then
                    'IF USER BREAKS OUT TO CHECK EXPRESSIONS, IMMEDIATELY CLOSE SHOP BY RAISING MESSAGE.
                    If GLOB.AXLentAdmin.AskYesNoQuestion("CUBE_FAIL_EXPRESSION_USER_CHECK") = MsgBoxResult.Yes Then
                        oContainer = CType(objReport.MyContainer, IBrowsable)
                        CType(oContainer, IBrowsable).Parent = oContainer.MyConnection
                        XCast.CastXContainer(oContainer).ParseAllExpressions()
                        GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                    Else
                        GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                    End If

                Else
                    GLOB.AXLentAdmin.Errors("CUBE_FAIL_EXPRESSION_PROBLEMS").RaiseMe()
                End If

            End If

            If .Failed Then
                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
            End If

        End With
        cubeGeneratorClass = Nothing
        ' Failures while stamping last_refresh_dt_stamp are ignored so a built cube is still
        ' registered. Now() is written into the literal in the current locale's text form.
        On Error Resume Next 'Swallow any unlimportant errors from here if the updating report error fails, but connections still work.
        strSQL = GData.GetUpdateSQL("report", New Object() {"last_refresh_dt_stamp"}, New Object() {"'" & Now() & "'"})
        strSQL = strSQL & vbCrLf & "WHERE id = " & CType(objReport, IBrowsable).ID & ";"
        GData.ExecTransaction(strSQL)

        On Error GoTo GenerateCubeERR 'Re-enable handler

        ' When IsAllarixBI is true, the connection records the @CUBEPATH@ form rather than the
        ' resolved file path.
        CreateOLAPContainer(IIf(IsAllarixBI(), strServerDimension, strCubFile), CType(objReport, IBrowsable).Name)

        GenerateCube = True
        Exit Function
' Unattended runs log the error; interactive runs restore the cursor and display it via PopError.
' GenerateCube stays False in both cases.
GenerateCubeERR:
        If PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext)) Then
            With ErrorStack(ErrorStack.Count)

                If gblnUnattendedExec Then
                    GLOB.Logger.LogError(.Number, .Source, .Description)
                Else
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                    PopError()
                End If
            End With
        End If

    End Function

    ''' <summary>
    ''' Command-line entry point: loads the report by id and builds its cube without shell UI
    ''' information. Success is logged when unattended and shown in a message box otherwise. An
    ''' unknown id raises OBJECTID_NOT_EXIST. A False result from GenerateCube needs no handling
    ''' here, because GenerateCube has already reported its error.
    ''' </summary>
    Public Sub GenerateCubeFromCommand(ByVal lngReportID As Integer)
        Dim R As IBrowsable
        Dim RR As CXLentReport
        Dim bResult As Boolean

        R = New CXLentReport
        RR = XCast.CastXReport(R)

        R.Refresh()
        RR = XCast.CastXReport(R)

        If R.SSeek(lngReportID) Then
            'GENERATE THE CUBE
            bResult = GenerateCube(RR, Nothing)

            If bResult Then
                If gblnUnattendedExec Then
                    GLOB.Logger.LogMessage(GLOB.AXLentAdmin.Messages("GENERATE_CUBE_SUCCESS").Value)
                Else
                    MsgBox(GLOB.AXLentAdmin.Messages("GENERATE_CUBE_SUCCESS").Value, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, gstrSystemName)
                End If
            End If
        Else
            With GLOB.AXLentAdmin.Errors("OBJECTID_NOT_EXIST")
                .RaiseMe("Report", lngReportID)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Makes sure an OLAP connection and a container, both named after the cube, exist. An existing
    ''' connection whose server and catalog are both empty is converted to point at the cube file
    ''' and cube name. A missing connection is created, and a blank OLAP container is added when
    ''' none of that name exists. Neither argument is changed, although both are passed ByRef.
    ''' </summary>
    Public Sub CreateOLAPContainer(ByRef strCubFile As String, ByRef strCubeDefName As String)
        Dim oconTyp As CXLentConTyp
        Dim oCon As CXLentCon
        Dim objCon As IBrowsable
        Dim objConTyp As IBrowsable

        Dim bContainerExists As Boolean
        Dim bConnectionExists As Boolean
        Dim bCUB2STANDALONECONVERSIONREQ As Boolean
        Dim lngCon As Integer
        Dim bResult As Boolean


        'CREATE ANY REQUIRED CONNECTIONS if necessary
        oconTyp = New CXLentConTyp
        objConTyp = oconTyp
        With objConTyp
            .Refresh()
        End With
        ' Only connection types whose olap_type_id is 1 are searched, so both the lookup and any
        ' new connection use those types.
        oconTyp.AddToFilter("olap_type_id = " & 1)

        oCon = New CXLentCon
        objCon = oCon

        With objCon
            .Parent = objConTyp
            .Refresh()
        End With

        oCon.AddToFilter("name='" & Replace(strCubeDefName, "'", "''") & "'")


        ' A connection counts as found only when the name filter leaves the recordset on a row,
        ' not at BOF or EOF.
        If Not objCon.BOF And Not objCon.EOF Then
            bConnectionExists = True

            lngCon = objCon.ID

            If MapNull(objCon.RawData.Fields("server").Value, "") = "" And MapNull(objCon.RawData.Fields("catalog").Value, "") = "" Then
                bCUB2STANDALONECONVERSIONREQ = True
            Else
                bCUB2STANDALONECONVERSIONREQ = False
            End If

            Dim oCont As CXLentContainer
            Dim Dyn As IBrowsable

            oCont = objCon.Children
            Dyn = oCont
            Dyn.Refresh()

            While Not Dyn.EOF
                If Dyn.Name = strCubeDefName Then
                    bContainerExists = True
                    Exit While
                End If
                Dyn.MoveNext()
            End While
        Else
            bConnectionExists = False
            bContainerExists = False
            bCUB2STANDALONECONVERSIONREQ = False
        End If


        If bCUB2STANDALONECONVERSIONREQ Then
            Dim strUniqueTable As String
            With objCon.RawData

                'SET SERVER AND CATALOG
                .Fields("server").Value = strCubFile
                .Fields("catalog").Value = strCubeDefName

                'SET UNIQUE TABLE AS BLANK TMP
                strUniqueTable = .Properties("Unique Table").Value
                .Properties("Unique Table").Value = ""
                .Update()
                .Properties("Unique Table").Value = strUniqueTable

            End With
        End If

        If Not bContainerExists Then
            If Not bConnectionExists Then


                ' The new connection's server is the cube file and its name and catalog are the
                ' cube name. Its id is kept so the container is created under it.
                lngCon = CreateConnections(objConTyp, strCubeDefName, "", "", strCubeDefName, strCubFile)
            End If
            oCon.ThisConnection = lngCon
            objCon.Refresh()


            CreateBlankContainer(objCon, strCubeDefName, CXLentContainer.eContainerTypes.eOLAPContainer, strCubeDefName, False, bResult)
        End If

    End Sub

    ''' <summary>
    ''' Only the ETL-definition group has supported report types; any other group returns Nothing.
    ''' The three ids are in the same order as the labels from SupportedReportTypeDescs.
    ''' </summary>
    Public Function SupportedReportTypeIDs(Optional ByVal GroupType As CXLentGroup.enumGroupEntities = -1) As Integer()

        If GroupType = CXLentGroup.enumGroupEntities.eETLDef Then
            SupportedReportTypeIDs = New Integer() {eDataMartType.eDataPump, eDataMartType.eActionScript, eDataMartType.eSSISPackage}
        End If
    End Function
    Public Function SupportedReportTypeDescs(Optional ByVal GroupType As CXLentGroup.enumGroupEntities = -1) As String()

        If GroupType = CXLentGroup.enumGroupEntities.eETLDef Then
            With GLOB.AXLentAdmin
                SupportedReportTypeDescs = New String() {.GetLabel("OBJ_ETL_DATA_PUMP"), .GetLabel("OBJ_ETL_ACTION_SCRIPT"), .GetLabel("OBJ_ETL_PACKAGE")}
            End With
        End If

    End Function

    ''' <summary>
    ''' Returns the trimmed template name. Under AbsolutePathing its file name is joined to
    ''' DynamicTemplePath when blueprint reporting is used, and to the default template folder
    ''' otherwise. Empty names, and all names when AbsolutePathing is off, come back unchanged.
    ''' </summary>
    Public ReadOnly Property GetFullTemplateFilePath(ByVal FileName As String, Optional ByVal UsingBluePrintReporting As Boolean = False, Optional ByVal DynamicTemplePath As String = "") As String
        Get
            Dim strTemp As String

            strTemp = Trim(MapNull(FileName, ""))

            If GSesh.Item("AbsolutePathing") And strTemp > "" Then
                If UsingBluePrintReporting Then
                    strTemp = DynamicTemplePath & StripFileFromPath(strTemp)
                Else
                    strTemp = GSesh.Item("DefaultTemplatePath") & StripFileFromPath(strTemp)
                End If
            End If

            Return strTemp
        End Get
    End Property

    ''' <summary>
    ''' Runs the report's pre-DDL check script against the report's own connection. Comments are
    ''' removed and the script is split on "&gt;&gt;" into batches for
    ''' ExecConditionalTransactionBatch, which shows progress when the run is not unattended. An
    ''' empty script runs nothing. Errors numbered -1 end the routine quietly; any other error is
    ''' re-raised as DATA_PUMP_ERROR with its description.
    ''' </summary>
    Public Sub ExecutePreDDL(ByVal oReport As CXLentReport)
        On Error GoTo ExecutePreDDLERR

        Dim lCurErr As Integer
        Dim strSQL As String
        Dim varScripts As Object
        Dim oAX As CData
        Dim R As CXLentReport
        Dim strScript As String

        oAX = New CData
        R = oReport


        strScript = R.DataPumpPreDDLCheck
        strScript = RemoveScriptComments(strScript)


        oAX.ConnectionString = CType(R.MyConnection, CXLentCon).ConnectionString

        If strScript > "" Then
            varScripts = Split(RemoveScriptComments(strScript), ">>")

            oAX.ExecConditionalTransactionBatch(varScripts, Not gblnUnattendedExec, GLOB.AXLentAdmin.GetLabel("STAT_RUNNING_ETL_PRE_CHECKS"), Tracing, , , True)
        End If

        R = Nothing
        Exit Sub

ExecutePreDDLERR:

        If Err.Number <> -1 Then
            GLOB.AXLentAdmin.Errors("DATA_PUMP_ERROR").RaiseMe(New Object() {Err.Description})
        End If
    End Sub

    ''' <summary>
    ''' Retargets every workbook connection whose OLE DB connection text equals
    ''' strExistingConnectionText and whose command type is cube. The connection string and the
    ''' command text are each assigned only when they differ from the new values.
    ''' </summary>
    Public Sub SetOLAPConnectionsWithTheseDetails(ByRef WrkBk As Microsoft.Office.Interop.Excel.Workbook, ByVal strExistingConnectionText As String, ByVal NewConnection As String, ByVal NewCommand As String)
        Dim CONN As Object

        If Not WrkBk.Connections Is Nothing Then
            For Each CONN In WrkBk.Connections
                If CONN.OLEDBConnection.Connection = strExistingConnectionText And _
                            CONN.OLEDBConnection.CommandType = Microsoft.Office.Interop.Excel.XlCmdType.xlCmdCube Then
                    If strExistingConnectionText <> NewConnection Then CONN.OLEDBConnection.Connection = NewConnection

                    If CONN.OLEDBConnection.CommandText <> NewCommand Then CONN.OLEDBConnection.CommandText = NewCommand
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Reassigns each cube pivot cache's Connection to itself, except for oExcludeThisPC, matched
    ''' by object identity. With IgnoreErrors set, a failing cache is skipped and the loop
    ''' continues.
    ''' </summary>
    Public Sub ForceRefreshOfAllCubePivotCaches(ByRef WrkBk As Microsoft.Office.Interop.Excel.Workbook, ByRef oExcludeThisPC As PivotCache, ByVal IgnoreErrors As Boolean)

        If IgnoreErrors Then
            On Error Resume Next
        End If

        Dim PC As PivotCache
        For Each PC In WrkBk.PivotCaches()
            If Not PC Is oExcludeThisPC Then
                If PC.CommandType = XlCmdType.xlCmdCube Then
                    PC.Connection = PC.Connection
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only when the report's connection type has OLAP type id 2. A Nothing report
    ''' gives False.
    ''' </summary>
    Public Function IsAnalysisServerCubeReport(ByRef Rep As CXLentReport) As Boolean
        Dim lngCUBETYP_OLAP As Integer
        Dim oConTyp As CXLentConTyp

        If Rep Is Nothing Then
            IsAnalysisServerCubeReport = False
            'Note that this includes AXOlap Cubes because we still need to be using CONSOLIDATION MODE for load to an SSAS Cube
        Else
            oConTyp = Rep.MyConnectionType
            lngCUBETYP_OLAP = CType(oConTyp, CXLentConTyp).OlapTypeID()
            IsAnalysisServerCubeReport = (lngCUBETYP_OLAP = 2)
            oConTyp = Nothing

        End If
    End Function

End Module
