' Routes command-bar clicks on the admin form to actions on the browsable object behind the
' focused explorer list item. CommandBars_Execute first moves focus onto the first selected item,
' then switches on the control id. Many ids just call the matching menu click handler, while
' others fetch the object with GetBrowseableObjectFromTag, check its type and call a method on it
' directly. Any error raised in a branch lands in one handler that can retry the failing
' statement. ProcessListViewItems rebuilds expanded group rows after the hidden-report setting
' changes, and two small helpers choose the icon set by launch mode and look up command bitmaps by
' id.
Imports PLLIB

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Read by the toggle-lock command to choose between unlock and lock. It is public and nothing
    ''' here sets it, so it must match the selected report before that command runs.
    ''' </summary>
    Public blnSelectedReportLocked As Boolean
    ''' <summary>
    ''' Passed on to ProcessListViewItems whenever the list is rebuilt from this form.
    ''' </summary>
    Dim mblnAutoRefreshing As Boolean

    ''' <summary>
    ''' Handles every command-bar control by its numeric Id. Branches that need the current object
    ''' read lstExplore.FocusedItem, so the focus step at the top must run before the Select.
    ''' </summary>
    Private Sub CommandBars_Execute(ByVal sender As Object, ByVal e As AxXtremeCommandBars._DCommandBarsEvents_ExecuteEvent) Handles CommandBars.Execute
        Dim sCommand As String
        Dim xRoot As CXLentRoot
        Dim xRep As CXLentReport
        Dim xGroup As CXLentGroup
        Dim xCon As CXLentCon
        Dim xExpr As CXLentExpr
        Dim xCtnr As CXLentContainer
        Dim xObject As Object
        Dim xLVChild As ListViewItem
        Dim xAny
        Dim objThis As PLLIB.IBrowsable

        'Get the command that has been executed
        Dim xControl As XtremeCommandBars.ICommandBarControl = e.control
        ' Errors are ignored only for the focus step. With nothing selected, SelectedItems(0)
        ' raises and the focused item simply stays as it was.
        On Error Resume Next

        'Make sure that the list item is focused
        lstExplore.FocusedItem = lstExplore.SelectedItems(0)
        ' MoveMenuUp runs only while the active menu bar is visible, and still under Resume Next,
        ' so its errors are ignored too.
        If CommandBars.ActiveMenuBar.Visible Then
            MoveMenuUp()
        End If

        ' From here any error jumps to ErrorHandler. In particular, if no item is focused, the
        ' later xLVChild.Tag access raises and the command is abandoned there.
        On Error GoTo ErrorHandler
        ' Several ids near the end have empty bodies: they are accepted and do nothing. Since
        ' there is no Case Else, an unlisted id also does nothing.
        Select Case xControl.Id
            Case 4008 'mnuBackup
                ' Many ids just forward to the existing menu click handler, passing that menu item
                ' as sender with empty event args, so the real behaviour lives in those handlers.
                mnuBackup_Click(mnuBackup, New System.EventArgs())

            Case 4009 'mnuSwitchMetaData
                mnuSwitchMetaData_Click(mnuSwitchMetaData, New System.EventArgs())

            Case 4010 'mnuCompactMetaData
                CompactMetaData()
            Case 4011 'mnuProxy
                mnuProxy_Click(mnuProxy, New System.EventArgs())

            Case 57665 'mnuExit
                mnuExit_Click(mnuExit, New System.EventArgs())

                '+++ START addins 2002
            Case 3027 'mnuRun
                mnuRun_Click(mnuRun, New System.EventArgs())
            Case 3019 'mnuCopy
                ' TypeName gives the runtime class name, so a text box copies its text and the
                ' explorer list copies an object.
                Select Case TypeName(Me.ActiveControl)
                    Case "TextBox"
                        ' The whole Text of the box is copied, not just its selection. SetText
                        ' raises on an empty string, so an empty box ends in ErrorHandler.
                        My.Computer.Clipboard.Clear()
                        My.Computer.Clipboard.SetText(Me.ActiveControl.Text)
                    Case "ListView"

                        xLVChild = lstExplore.FocusedItem
                        xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                        ' Only objects implementing ICopy can be copied; anything else is skipped
                        ' silently.
                        If TypeOf (xObject) Is ICopy Then
                            Call mnuCopy_Click(mnuCopy, New System.EventArgs())
                        End If
                End Select
            Case 3020 'mnuMove
                Call mnuMove_Click(mnuMove, New System.EventArgs())
            Case 3021 'mnuPaste
                If TypeName(Me.ActiveControl) = "TextBox" Then
                    ' Replaces the current selection, or inserts at the caret, with the clipboard
                    ' text.
                    DirectCast(Me.ActiveControl, System.Windows.Forms.TextBox).SelectedText = My.Computer.Clipboard.GetText
                Else
                    ' Pasting into the list is gated on the bar control with this id existing and
                    ' being enabled, so nothing happens while the bar disallows paste.
                    If Not CommandBars.FindControl(Nothing, 3021S, Nothing, True) Is Nothing Then
                        If CommandBars.FindControl(Nothing, 3021S, Nothing, True).Enabled Then
                            Call mnuPaste_Click(mnuPaste, New System.EventArgs())
                        End If
                    End If
                End If
            Case 3022 'mnuAddChildren
                Call mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
            Case 3023 'mnuAddChildren
                ' MetaDataTemplate GroupWithConnection
                mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
            Case 4050 'mnuAddChildren
                ' MetaDataTemplate GroupWithConnection
                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                ' Adding children through this id is limited to root, group and report entity
                ' group objects.
                If TypeOf xObject Is CXLentRoot _
                Or TypeOf xObject Is CXLentGroup _
                Or TypeOf xObject Is CXLentRptEntityGrp Then
                    Call mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
                End If
            Case 3028 'mnuDesign
                Call mnuDesign_Click(mnuDesign, New System.EventArgs())
            Case 3029 'mnuMakeTemplate
                Call mnuMakeTemplate_Click(mnuMakeTemplate, New System.EventArgs())
            Case 3030 'mnuCreatePipFile
                Call mnuCreatePipFile_Click(mnuCreatePipFile, New System.EventArgs())
            Case 3031 'mnuToggleLock
                'Toggle the lock status
                xLVChild = lstExplore.FocusedItem
                ' xRep is loaded but plays no part in the choice, which rests only on
                ' blnSelectedReportLocked.
                xRep = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                If blnSelectedReportLocked Then
                    Call mnuUnLock_Click(mnuUnLock, New System.EventArgs())
                Else
                    Call mnuLock_Click(mnuLock, New System.EventArgs())
                End If

            Case 3032 'mnuSample
                Call mnuSample_Click(mnuSample, New System.EventArgs())
            Case 3033 'mnuParse
                Call mnuParse_Click(mnuParse, New System.EventArgs())

            Case 3025 'mnuDelete
                Call mnuDelete_Click(mnuDelete, New System.EventArgs())
            Case 3024 'mnuRename
                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                ' Root items are never renamed; the empty branch skips them.
                If TypeOf (xObject) Is CXLentRoot Then
                Else
                    Call mnuRename_Click(mnuRename, New System.EventArgs())
                End If

            Case 3000 'mnuProperties
                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                ' Properties from this id open only for report entities.
                If TypeOf (xObject) Is CXLentRptEntity Then
                    Call mnuProperties_Click(mnuProperties, New System.EventArgs())
                End If
                xObject = Nothing

            Case 3026 'mnuRefresh
                ' MetaDataTemplate 2009-08-14
                Call mnuRefresh_Click(mnuRefresh, New System.EventArgs())

            Case 3034
                'Handle history case
                Call mnuHistory_Click(mnuHistory, New System.EventArgs())


                'Handle the importing of reports
                '*******************************
            Case 3006 'Import a single report
                xLVChild = lstExplore.FocusedItem
                ' objThis is typed as IBrowsable, so a tag object that does not implement it
                ' raises here.
                objThis = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                ' The import target is chosen by type: a group imports into itself, a root into
                ' itself, and anything else imports through a new CXLentRoot.
                If TypeOf (objThis) Is CXLentGroup Then
                    xGroup = DirectCast(objThis, CXLentGroup)
                    Call xGroup.ImportReport()
                    xGroup = Nothing
                ElseIf TypeOf (objThis) Is CXLentRoot Then
                    xRoot = DirectCast(objThis, CXLentRoot)
                    Call xRoot.ImportReport()
                    xRoot = Nothing
                Else
                    xRoot = New CXLentRoot
                    Call xRoot.ImportReport()
                    xRoot = Nothing
                End If

                ' The list is refreshed after every import branch so the result shows up.
                Call mnuRefresh_Click(mnuRefresh, New System.EventArgs())
                objThis = Nothing
            Case 3007 'Export a single report
                On Error GoTo ErrorHandler
                xLVChild = lstExplore.FocusedItem
                ' Assigning to a typed variable converts the returned object. If the focused item
                ' is not a report, the conversion raises and ErrorHandler takes over; the same
                ' holds for the other typed fetches below.
                xRep = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                ' The feature check runs before the export, so an error from it stops the export
                ' and goes to ErrorHandler.
                AssertFeatureExpired(eTrialableFeautures.eExportReport)
                xRep.ExportRep("", "", True, True, False)

                'Destroy the objects
                xRep = Nothing
            Case 3008 'Toggle output mode for the *root*
                xLVChild = lstExplore.FocusedItem
                ' The focused object must be the root; any other type fails the conversion into
                ' xRoot.
                xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                Call xRoot.SwitchOutputMode()

                'Destroy the objects
                xRoot = Nothing
            Case 3010 'toggle hidden
                ' MetaDataTemplate AdminHide
                gblnShowHiddenReports = Not gblnShowHiddenReports
                ' Reprocessing after the flip re-explodes the flagged group rows, so their
                ' children are rebuilt under the new hidden-report setting.
                ProcessListViewItems(lstExplore, mblnAutoRefreshing)

            Case 3009 'generate scheduling command string
                xLVChild = lstExplore.FocusedItem
                xRep = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                Call xRep.GenerateSchedulingCommand()

                'Destroy the objects
                xRep = Nothing
            Case 3011 'Bulk import update reports
                xLVChild = lstExplore.FocusedItem
                xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                ' Bulk import update runs only when one of the two edition checks passes.
                ' Otherwise a localised error is raised here and shown through ErrorHandler.
                If IsAllarixBI() Or IsBICore() Then
                    Call xRoot.Raltaza_BulkImportUpdateReports()
                Else
                    Err.Raise(vbObjectError, Description:=GLL("ERR_BULK_IMP_NOT_SUPPORTED", Nothing))
                End If

                xRoot = Nothing
            Case 3012 'Additional reports
                ' GetWebURL turns each web content item into a URL. Unlike the help and home
                ' pages, the additional reports, learning and knowledgebase pages launch without
                ' any check.
                sCommand = GetWebURL(eWebContentItems.eAdditionalReports)
                LaunchWebPage(sCommand)

            Case 3040 'Run
                xLVChild = lstExplore.FocusedItem
                xAny = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                ' The last msubRun argument separates a full run (True) from a test run (False).
                ' The object is held late-bound in xAny so any browsable type can be passed.
                Call Me.msubRun(False, Nothing, xAny, True)

            Case 3041 'Test run
                xLVChild = lstExplore.FocusedItem
                xAny = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Call Me.msubRun(False, Nothing, xAny, False)

            Case 3014 'Scrub template
                xLVChild = lstExplore.FocusedItem
                xRep = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                Call xRep.ScrubTemplate()

                'Destroy the objects
                xRep = Nothing
            Case 3015 'Clean history
                xLVChild = lstExplore.FocusedItem
                xRep = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                Call xRep.ClearHistory()

                'Destroy the objects
                xRep = Nothing
            Case 3016
                'show system VARIABLES
                modIxsaNixAdmin.ShowSystemVariables()
            Case 3042
                xLVChild = lstExplore.FocusedItem
                ' Unlike 4040, this tenant viewer id requires the focused object to be the root
                ' and does not fall back to a new one.
                xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Call xRoot.LaunchTenantViewer()

                'Destroy the objects
                xRoot = Nothing
            Case 3043
                xLVChild = lstExplore.FocusedItem
                xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Call xRoot.ClearTenantConnectionCache()

                'Destroy the objects
                xRoot = Nothing
            Case 3018
                ' Declared without a type so Excel's members are resolved late, at run time.
                Dim xAXApp
                xAXApp = Nothing
                On Error Resume Next
                ' GetObject with no path attaches to an Excel instance that is already running.
                ' When none is running it raises, Resume Next swallows that, and xAXApp stays
                ' Nothing.
                xAXApp = GetObject(, "Excel.Application")
                On Error GoTo ErrorHandler
                If Not xAXApp Is Nothing Then
                    ' Turns user interaction back on in that running Excel instance.
                    xAXApp.Interactive = True
                End If

            Case 3035 'Help page
                sCommand = GetWebURL(eWebContentItems.eHelpPage)
                ' Call the web page unless internet is off
                If IsInternetOn(sCommand) Then
                    LaunchWebPage(sCommand)
                Else
                    Call mnuHelp_Click(mnuHelp, New System.EventArgs())
                End If

            Case 3036 'Home page
                sCommand = GetWebURL(eWebContentItems.eHomePage)
                ' Call the web page only if there is a value. On 21/03/06, this value is blank for US customers, Raltaza decision, not ours. Bug 2289
                If sCommand > "" Then
                    LaunchWebPage(sCommand)
                End If

            Case 3037 'Learning page
                sCommand = GetWebURL(eWebContentItems.eLearning)
                LaunchWebPage(sCommand)

            Case 3038 'Knowledge page
                sCommand = GetWebURL(eWebContentItems.eKnowledgebase)
                LaunchWebPage(sCommand)

            Case 3039 'About box...
                frmAboutIntegration.ShowDialog()

            Case 4012
                Select Case TypeName(Me.ActiveControl)
                    Case "TextBox"
                        My.Computer.Clipboard.Clear()
                        My.Computer.Clipboard.SetText(Me.ActiveControl.Text)
                    Case "ListView"
                        xLVChild = lstExplore.FocusedItem
                        xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                        If TypeOf (xObject) Is ICopy Then
                            Call mnuCopy_Click(mnuCopy, New System.EventArgs())
                        End If
                End Select
            Case 4013 'mnuMove
                Call mnuMove_Click(mnuMove, New System.EventArgs())
            Case 4014 'mnuPaste
                If TypeName(Me.ActiveControl) = "TextBox" Then
                    DirectCast(Me.ActiveControl, System.Windows.Forms.TextBox).SelectedText = My.Computer.Clipboard.GetText
                Else
                    If Not CommandBars.FindControl(Nothing, 4014S, Nothing, True) Is Nothing Then
                        If CommandBars.FindControl(Nothing, 4014S, Nothing, True).Enabled Then
                            Call mnuPaste_Click(mnuPaste, New System.EventArgs())
                        End If
                    End If
                End If
            Case 4015 'mnuParse

                Call mnuParse_Click(mnuParse, New System.EventArgs())
            Case 4016 'mnuSample

                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                ' An expression samples within its parent container's QueryGovernorLimit and the
                ' session SampleLimit converted with CInt. A container calls SampleData with no
                ' arguments.
                If TypeOf (xObject) Is CXLentExpr Then
                    xExpr = XCast.CastXExpr(xObject)
                    With xExpr
                        .SampleData(XCast.CastXContainer(xExpr.Parent).QueryGovernorLimit, CInt(GSesh("SampleLimit")))


                        'Destroy the objects
                        xCtnr = Nothing
                        xExpr = Nothing
                        xObject = Nothing

                    End With
                ElseIf TypeOf (xObject) Is CXLentContainer Then
                    With XCast.CastXContainer(xObject)
                        .SampleData()
                    End With
                End If

            Case 4017 'mnuRename
                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                ' As with 3024, root items are never renamed.
                If TypeOf (xObject) Is CXLentRoot Then
                Else
                    Call mnuRename_Click(mnuRename, New System.EventArgs())
                End If

            Case 4000 'mnuProperties
                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                ' This properties id covers connection types, connections, containers and
                ' expressions, which is a different set from the one id 3000 accepts.
                If TypeOf xObject Is CXLentConTyp Or TypeOf xObject Is CXLentCon Or TypeOf xObject Is CXLentContainer Or TypeOf xObject Is CXLentExpr Then
                    Call mnuProperties_Click(mnuProperties, New System.EventArgs())
                End If
                xObject = Nothing


            Case 4018 'mnuDelete

                Call mnuDelete_Click(mnuDelete, New System.EventArgs())
            Case 4019
                Call mnuRefresh_Click(mnuRefresh, New System.EventArgs())
            Case 4020

                xLVChild = lstExplore.FocusedItem
                ' The focused object must be an expression; any other type fails the conversion
                ' and reaches ErrorHandler.
                xExpr = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                xExpr.TestLookup()

                xExpr = Nothing
            Case 4021
                ' MetaDataTemplate GroupWithConnection
                mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
            Case 4022 'mnuShowDepend

                xLVChild = lstExplore.FocusedItem
                ' ShowDepends here, and ReplaceInAllExpressions and ParseAllExpressions below, all
                ' need the focused object to be a container.
                xCtnr = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                xCtnr.ShowDepends()

                'Destroy the objects
                xCtnr = Nothing
            Case 4023 'Replace in all expressions

                xLVChild = lstExplore.FocusedItem
                xCtnr = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                xCtnr.ReplaceInAllExpressions()
                xCtnr = Nothing
            Case 4024 'Compile in all expressions

                xLVChild = lstExplore.FocusedItem
                xCtnr = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                xCtnr.ParseAllExpressions()
                xCtnr = Nothing
            Case 4025
                ' Ids 4025 and 4026 add children with no type check, unlike 4050 and 4051.
                mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
            Case 4026
                mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
            Case 4027 'mnuConnectionProperties
                xLVChild = lstExplore.FocusedItem
                xCon = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                Call xCon.ConnectionProperties()

                'Destroy the objects
                xCon = Nothing
            Case 4051 'mnuAddChildren
                ' MetaDataTemplate GroupWithConnection
                xLVChild = lstExplore.FocusedItem
                xObject = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                ' This add-children id is limited to connection types, connections and containers.
                If TypeOf xObject Is CXLentConTyp _
                Or TypeOf xObject Is CXLentCon _
                Or TypeOf xObject Is CXLentContainer Then
                    Call mnuAddChildren_Click(mnuAddChildren, New System.EventArgs())
                End If
            Case 4033
                xLVChild = lstExplore.FocusedItem
                xCon = GetBrowseableObjectFromTag(xLVChild.Tag, True)

                xCon.ImportReport()

                xCon = Nothing
            Case 4034 'mnuDirectQuery
                ' MetaDataTemplate DirectQuery
                xLVChild = lstExplore.FocusedItem
                ' Only this branch guards against having no focused item. With none, or with a
                ' non-root object, a new CXLentRoot runs the direct query.
                If Not xLVChild Is Nothing Then
                    If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                        xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                    Else
                        xRoot = New CXLentRoot()
                    End If
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.LaunchDirectQuery()
                xRoot = Nothing
            Case 4035
                xLVChild = lstExplore.FocusedItem
                ' Same root-or-new-root choice as 4034 but without the null check. The same
                ' pattern repeats for 4040 to 4043 and 4039; with no focused item, the Tag access
                ' raises into ErrorHandler.
                If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                    xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.ConfigRenderer()
                xRoot = Nothing
            Case 4036
                'show system VARIABLES
                modIxsaNixAdmin.ShowSystemVariables()
            Case 4040
                xLVChild = lstExplore.FocusedItem
                If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                    xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.LaunchTenantViewer()
                xRoot = Nothing
            Case 4041
                xLVChild = lstExplore.FocusedItem
                If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                    xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.ClearTenantConnectionCache()
                xRoot = Nothing
            Case 4042
                xLVChild = lstExplore.FocusedItem
                If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                    xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.OpenLogFile()
                xRoot = Nothing
            Case 4043
                xLVChild = lstExplore.FocusedItem
                If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                    xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.KillLogFile()
                xRoot = Nothing
            Case 4039
                ' Update MetaData
                xLVChild = lstExplore.FocusedItem
                If TypeOf GetBrowseableObjectFromTag(xLVChild.Tag, True) Is CXLentRoot Then
                    xRoot = GetBrowseableObjectFromTag(xLVChild.Tag, True)
                Else
                    xRoot = New CXLentRoot()
                End If
                xRoot.UpdateMetabase("", True, True, False, Nothing)
                xRoot = Nothing
                ' +++ End 3rd Connector 2018-01-19

            Case 3001
            Case 3002
            Case 3003
            Case 3004
            Case 3005
            Case 3013
            Case 3017
            Case 4001
            Case 4002
            Case 4003
            Case 4004
            Case 4005
            Case 4006
            Case 4007
            Case 4028
            Case 4029
            Case 4030
            Case 4031
            Case 4032
            Case 4037
            Case 4038
            Case 4044
            Case 4045
            Case 4046
            Case 4047
            Case 4048
            Case 4049

        End Select
        ' Exit Sub keeps a normal finish from falling into the handler.
        Exit Sub

ErrorHandler:
        ' If the user picks retry, Resume runs again the statement that raised. Any other choice
        ' abandons the command.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False) = vbRetry Then
            Resume
        End If
        ' Runs only after a non-retried error, calling status with empty text.
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Rebuilds using the form's own list and auto-refresh flag.
    ''' </summary>
    Public Sub ProcessListViewItems()

        Call ProcessListViewItems(Me.lstExplore, Me.mblnAutoRefreshing)
    End Sub

    ''' <summary>
    ''' Collapses and re-expands every group row whose tag is flagged, then restores the original
    ''' selection. At least one item must be selected on entry, because SelectedItems(0) raises
    ''' otherwise. Each row's Tag is indexed as an array: slot 0 holds the object and slot 2 a
    ''' Boolean flag.
    ''' </summary>
    Public Sub ProcessListViewItems(ByVal lstExplore As System.Windows.Forms.ListView, ByVal mblnAutoRefreshing As Boolean)

        Dim lviSelTag As ListViewItem
        Dim lviThis As ListViewItem
        Dim oBrowChild As IBrowsable

        ' The first selected item is saved so the selection can be put back after the loop moves
        ' focus across rows.
        lviSelTag = lstExplore.SelectedItems(0)

        'Hide all but the most top level
        For Each lviThis In lstExplore.Items
            If TypeOf lviThis.Tag(0) Is CXLentGroup Then
                If lviThis.Tag(2) = True Then
                    ' Focus and selection move to the group row because FocusedItem is what
                    ' DeExplode, GetBrowseableObjectFromTag and Explode are given next.
                    lviThis.Focused = True
                    mblnAutoRefreshing = True
                    lstExplore.FocusedItem.Selected = True
                    ' DeExplode runs before Explode so the row's children are rebuilt from the
                    ' object's current Children.
                    DeExplode(lstExplore.FocusedItem)
                    oBrowChild = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True).Children

                    Explode(oBrowChild, lstExplore.FocusedItem, False)
                End If
            End If
        Next lviThis

        'Select the appropriate node
        lviSelTag.Selected = True

    End Sub

    ''' <summary>
    ''' Loads the icon set that matches eLaunchMode: report manager icons in client mode, connector
    ''' icons in admin mode, and none for any other mode.
    ''' </summary>
    Private Sub LoadResources()

        If eLaunchMode = eRunMode.eClient Then
            Call LoadReportManagerIcons()
        ElseIf eLaunchMode = eRunMode.eAdmin Then
            Call LoadConnectorIcons()
        End If

    End Sub

    Private Function GetCommandResourceImage(id As Integer) As Drawing.Bitmap
        ' Resource keys are "png" followed by the id, so id 3019 looks up "png3019".
        Dim strKey As String = "png" + id.ToString
        ' TryCast yields Nothing when the key is missing or the resource is not a Bitmap, so
        ' callers must allow for a missing image.
        Return TryCast(My.Resources.ResourceManager.GetObject(strKey), Drawing.Bitmap)
    End Function

End Class
