' Runs the admin form's Edit and Help menu commands. These cover compacting metadata through
' PLMAINT.EXE, capturing copy instructions, creating report shortcuts or pipe files, running
' custom methods, deleting explorer items, opening the designer, and launching help pages. Most
' handlers turn the focused or selected lstExplore row into a business object with
' GetBrowseableObjectFromTag, show a status message while they work, and clear it afterwards.
' Errors go to AppEventErrorHandler: Retry re-runs the failing statement, and any other answer
' clears the status bar and ends the handler. The web-link handlers use On Error Resume Next
' instead and read their target from the menu item's Tag.
#Region " Imports "

Imports PLLIB
#End Region

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set by mnuCopy_Click from the focused object's CopyInstructs. The form keeps it after the
    ''' source object is released, and nothing in this file reads it back.
    ''' </summary>
    Private moCopyInstructs As CCopyInstructions


    ''' <summary>
    ''' Declining the confirmation question does nothing. Accepting builds a PLMAINT.EXE COMPACT
    ''' command line, starts it, and then closes mdiMain rather than just this form. The body is the
    ''' same as CompactMetaData, so any change to the command line must be made in both places.
    ''' </summary>
    Public Sub mnuCompact_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCompact.Click

        On Error GoTo ErrHandler

        Dim PLMaintPath As String
        Dim lngRetTemp As Integer

        If GLOB.AXLentAdmin.AskYesNoQuestion("COMPACT_EVDAVIA_SHUTDOWN") = MsgBoxResult.Yes Then

            If modSolutionAutoConnect.IsAllarixBI Then
                ' Chr(34) puts the executable path in double quotes so a directory with spaces
                ' stays one argument. WrapPath's result is joined straight onto PLMAINT.EXE, so it
                ' has to end with a path separator. The session's "Conn" value follows COMPACT.
                PLMaintPath = Chr(34) & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE" & Chr(34) & " COMPACT " & GSesh("Conn")
            ElseIf modSolutionAutoConnect.IsBICore Then
                PLMaintPath = Chr(34) & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE" & Chr(34) & " COMPACT " & GSesh("Conn")
                ' Only the IsBICore branch adds a culture. UCase makes "en" and "En" count as
                ' English too. For another code such as "FR", the text becomes COMPACT
                ' <conn>;CULTURE= FR, glued onto the connection value and including the space
                ' after the equals sign.
                If UCase(GSesh.Item("@LANGCODE@")) <> "EN" Then
                    PLMaintPath = PLMaintPath & ";CULTURE= " & GSesh("@LANGCODE@")
                End If
            Else
                ' When neither solution flag is set, PLMAINT gets COMPACT with no connection
                ' string at all.
                PLMaintPath = Chr(34) & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE" & Chr(34) & " COMPACT"
            End If
            ' The elevated launch is used only for IsBICore or IsAllarixBI when IsSimplyAccounting
            ' is false. Every other case uses a plain Launch with normal focus.
            If (modSolutionAutoConnect.IsBICore Or modSolutionAutoConnect.IsAllarixBI) And Not modSimplyAccounting.IsSimplyAccounting Then
                LaunchModuleWithAttemptedElevationForVista(eVistaElavateModes.eLaunchBackup, False, PLMaintPath)
            Else
                lngRetTemp = Launch(PLMaintPath, AppWinStyle.NormalFocus)
            End If

            ' Close the admin app and force all other apps to close
            mdiMain.Close()
        End If

        Exit Sub

ErrHandler:
        ' Retry resumes at the statement that raised the error. Any other answer clears the status
        ' bar and leaves the sub.
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Same prompt, command-line building, launch and mdiMain shutdown as mnuCompact_Click, but it
    ''' can be called directly without a menu event.
    ''' </summary>
    Public Sub CompactMetaData()

        On Error GoTo ErrHandler

        Dim PLMaintPath As String
        Dim lngRetTemp As Integer

        If GLOB.AXLentAdmin.AskYesNoQuestion("COMPACT_EVDAVIA_SHUTDOWN") = MsgBoxResult.Yes Then

            If modSolutionAutoConnect.IsAllarixBI Then
                PLMaintPath = Chr(34) & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE" & Chr(34) & " COMPACT " & GSesh("Conn")
            ElseIf modSolutionAutoConnect.IsBICore Then
                PLMaintPath = Chr(34) & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE" & Chr(34) & " COMPACT " & GSesh("Conn")
                If UCase(GSesh.Item("@LANGCODE@")) <> "EN" Then
                    PLMaintPath = PLMaintPath & ";CULTURE= " & GSesh("@LANGCODE@")
                End If
            Else
                PLMaintPath = Chr(34) & WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE" & Chr(34) & " COMPACT"
            End If
            If (modSolutionAutoConnect.IsBICore Or modSolutionAutoConnect.IsAllarixBI) And Not modSimplyAccounting.IsSimplyAccounting Then
                LaunchModuleWithAttemptedElevationForVista(eVistaElavateModes.eLaunchBackup, False, PLMaintPath)
            Else
                lngRetTemp = Launch(PLMaintPath, AppWinStyle.NormalFocus)
            End If

            ' Close the admin app and force all other apps to close
            mdiMain.Close()
        End If

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    Public Sub mnuCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCopy.Click

        'UPGRADE_NOTE: Object mobjSource may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim mobjSource As ICopy
        On Error GoTo ErrHandler

        status(GLL("STAT_SEEK_OBJ"), False, False, False)
        ' FocusedItem is used without a check. If no row has focus, the access raises an error
        ' that lands in ErrHandler, and moCopyInstructs keeps its previous value.
        mobjSource = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
        ' Only the copy instructions are kept. The object reference is dropped straight away.
        moCopyInstructs = mobjSource.CopyInstructs
        mobjSource = Nothing

        status("", False, False, False)

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub


    ''' <summary>
    ''' Gives the focused report a direct way to be opened. It creates either a .lnk shortcut that
    ''' starts this executable with -R&lt;report ID&gt;, or a pipe file saved through CPipFile.
    ''' UseLNKFilesForShortcuts chooses between them, both for the save dialog and for the creation
    ''' step.
    ''' </summary>
    Public Sub mnuCreatePipFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCreatePipFile.Click

        Dim strPath As String
        Dim strInitialDir As String
        Dim mobjReport As CXLentReport
        Dim mobjPipFile As CPipFile
        Dim sSolutionExt As String
        'UPGRADE_WARNING: Dim has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEC3998A7F9"'
        Dim strPipCmd As String

        On Error GoTo ErrHandler


        status(GLL("STAT_SEEK_OBJ"), False, False, False)
        mobjReport = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
        ' The export and create-pip-file permissions are checked before any dialog opens. A
        ' failure here reaches ErrHandler before the user is asked for a path.
        XCast.CastIPermissionCheck(mobjReport).AssertPermissionCheck(New Object() {eSecuredActions.prXlntTab1LUExport, eSecuredActions.prXlntTab1OptnCreatePipFile}, -1)

        ' SolutionID becomes the extension suffix. For example, SolutionID "1" gives a "pr1"
        ' default extension, a default file name of "<report name>.pr1", and later association of
        ' "PR1" files.
        sSolutionExt = GSesh("SolutionID")
        If UseLNKFilesForShortcuts Then
            ' The shortcut dialog starts on the desktop. The pipe-file dialog gets an empty
            ' initial directory.
            strInitialDir = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            strPath = GetFileName("SAVE", GLL("RUNTIME_VWR_FILES") & " (*.lnk)|*.lnk", strInitialDir, GLL("PROMPT_SAVE_AS"), "lnk", UpgradeSupport.PLLIBICast_definst.CastXBrowsable(mobjReport).Name & ".lnk", False)
        Else
            strPath = GetFileName("SAVE", GLL("SAVE_PR_FILE", New Object() {sSolutionExt}), "", GLL("PROMPT_SAVE_AS"), "pr" & sSolutionExt, UpgradeSupport.PLLIBICast_definst.CastXBrowsable(mobjReport).Name & ".pr" & sSolutionExt, False)
        End If
        ' The comparison is true for any non-empty path. An empty result skips creation, and only
        ' the status bar is cleared.
        If strPath > "" Then
            status(GLL("STAT_CREATE_PR_FILE"), False, False, False)

            If UseLNKFilesForShortcuts Then

                Dim strShortCutrDescription As String

                Dim strShortcutParams As String

                strShortcutParams = GetAllCommandLineParameters(False) ' used to get the venid if any, consolidate tabs are excluded, multiple installs too

                ' The report ID goes in front of the existing parameters. For example, ID 42 with
                ' parameters "/X" gives "-R42 /X".
                strShortcutParams = "-R" & UpgradeSupport.PLLIBICast_definst.CastXBrowsable(mobjReport).ID & " " & strShortcutParams

                ' The parameter string may be rewritten to fit a character limit before the
                ' shortcut is created. The shortcut's target is this assembly's .exe in the
                ' application directory.
                strShortcutParams = ChangeLNKParamsIfCharacterLimitReached(WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe", strShortcutParams)
                Create_ShortCut(WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe", strPath, "", strShortcutParams)

                strShortCutrDescription = GLL("REP_SHORTCUT_CREATED", New Object() {strPath})

                MsgBox(strShortCutrDescription, MsgBoxStyle.Information, MsgHeadComplete, "", 0)


            Else

                mobjPipFile = New CPipFile
                With mobjPipFile
                    ' The pipe file is described by the connection from SVDConn(""), the report ID
                    ' and the chosen path, all set before Persist is called.
                    .ConnectionString = SVDConn("")
                    .ReportID = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(mobjReport).ID
                    .PipeFile = strPath

                    ' Must persist before we can associate files
                    .Persist()
                    AssociatePR1Files("PR" & sSolutionExt)    ' Fault 4353 - Was only associating PR1 files when importing from PLAdmin and Plum32

                    ' This confirmation text comes from GLOB.AXLentAdmin.GetLabel rather than GLL,
                    ' with the saved path inserted.
                    strPipCmd = GLOB.AXLentAdmin.GetLabel("PIP_CREATED", New Object() {strPath})

                    MsgBox(strPipCmd, MsgBoxStyle.Information, MsgHeadComplete, "", 0)
                End With
            End If
        End If

        status("", False, False, False)

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)

    End Sub

    ''' <summary>
    ''' GetIndex maps the sender to its position in the mnuCustomX control array. That item's Tag
    ''' names the method that ExecMethod runs on the first selected row. Unlike
    ''' HandleCustomItemClick, it uses SelectedItems(0), not FocusedItem, so an empty selection
    ''' raises an error into ErrHandler.
    ''' </summary>
    Public Sub mnuCustomX_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuCustomX.Click
        Dim Index As Short = mnuCustomX.GetIndex(eventSender)
        Dim mobjCustX As ICustomMethods
        Dim strTag As String

        On Error GoTo ErrHandler

        status(GLL("STAT_SEEK_OBJ"), False, False, False)
        mobjCustX = GetBrowseableObjectFromTag(lstExplore.SelectedItems.Item(0).Tag, True)
        With mnuCustomX.Item(Index)
            ' The Tag is copied as a string before ExecMethod runs, and the language check
            ' afterwards compares this saved value.
            strTag = CStr(.Tag)
            status(GLL("STAT_EXEC_CUST_FUNC", New Object() {.Text}), False, False, False)
            mobjCustX.ExecMethod(.Tag)

            ' Language toggle
            'If the menu item selected switches from French to English then don't bother
            'trying to refresh the explorer as you will get an error. Just exit now.
            If strTag = "SwitchToEnglish" Then
                ' This early exit leaves the "executing custom function" status text in place,
                ' because the clearing call below is skipped.
                Exit Sub
            End If
        End With

        status("", False, False, False)

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' There is no Handles clause, so this handler has to be attached with AddHandler wherever the
    ''' custom items are created. The Object sender is converted implicitly to ToolStripMenuItem on
    ''' the call. A sender of any other type fails that conversion here, and this sub has no error
    ''' handler.
    ''' </summary>
    Public Sub mnuCustomItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        HandleCustomItemClick(eventSender)

    End Sub

    Private Sub HandleCustomItemClick(ByVal menuItem As System.Windows.Forms.ToolStripMenuItem)

        'UPGRADE_NOTE: Object mobjCustX may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim mobjCustX As ICustomMethods
        Dim strTag As String

        On Error GoTo ErrHandler

        status(GLL("STAT_SEEK_OBJ"), False, False, False)
        ' The target object comes from the focused row, and the clicked item's Tag names the
        ' method to run.
        mobjCustX = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
        With menuItem
            strTag = CStr(.Tag)
            status(GLL("STAT_EXEC_CUST_FUNC", New Object() {.Text}), False, False, False)
            ' Listen for Processitems
            If TypeOf mobjCustX Is CXLentRoot Then
                ' Only CXLentRoot objects raise ProcessItemsEvent. The handler is attached just
                ' for the duration of ExecMethod so ProcessListViewItems can act on the list while
                ' the method runs, and it is detached afterwards.
                AddHandler DirectCast(mobjCustX, CXLentRoot).ProcessItemsEvent, AddressOf ProcessListViewItems
            End If

            mobjCustX.ExecMethod(.Tag)

            ' Remove Listener
            If TypeOf mobjCustX Is CXLentRoot Then
                RemoveHandler DirectCast(mobjCustX, CXLentRoot).ProcessItemsEvent, AddressOf ProcessListViewItems
            End If

            ' Language toggle
            'If the menu item selected switches from French to English then don't bother
            'trying to refresh the explorer as you will get an error. Just exit now.
            If strTag = "SwitchToEnglish" Then
                Exit Sub
            End If

            ' After an "ImportReport" method, the explorer is reloaded through mnuRefresh_Click,
            ' called with a fresh EventArgs.
            If strTag = "ImportReport" Then
                Call mnuRefresh_Click(mnuRefresh, New System.EventArgs())
            End If

        End With

        status("", False, False, False)

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Acts on whichever control has focus. For lstExplore it confirms, removes child rows, deletes
    ''' the object, removes the row and moves focus up one row. Any other list is handed to
    ''' cmdRemove_Click. Both paths end with the form closing if the explorer is empty, or being
    ''' reactivated otherwise.
    ''' </summary>
    Public Sub mnuDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDelete.Click

        Dim mobjDeletable As IDeletable
        Dim mobjBrowsable As IBrowsable
        Dim mobjDelOwnMsg As IDeleteOwnMessage
        Dim mintItemRemoved As Integer
        Dim res As MsgBoxResult

        On Error GoTo ErrHandler

        ' mctrlWithFocus must be a ListView with at least one selected row. If not, the cast or
        ' the indexing fails into ErrHandler.
        mobjDeletable = GetBrowseableObjectFromTag(DirectCast(mctrlWithFocus, ListView).SelectedItems.Item(0).Tag, True)

        mobjBrowsable = DirectCast(mobjDeletable, IBrowsable)
        If mctrlWithFocus Is lstExplore Then
            ' Objects implementing IDeleteOwnMessage show their own confirmation unless
            ' UseConsoleMsg is true. In that case the standard CONFIRM_DELETE question is asked
            ' with the type name and name. AndAlso makes sure the cast is only tried after the
            ' type test passes.
            If TypeOf mobjBrowsable Is IDeleteOwnMessage AndAlso Not XCast.CastIDeleteOwnMessage(mobjBrowsable).UseConsoleMsg Then
                mobjDelOwnMsg = XCast.CastIDeleteOwnMessage(mobjBrowsable)
                res = mobjDelOwnMsg.DeleteMsg()
            Else
                res = GLOB.AXLentAdmin.AskYesNoQuestion("CONFIRM_DELETE", New Object() {mobjBrowsable.TypeName, mobjBrowsable.Name}, "")
            End If

            If res = MsgBoxResult.Yes Then
                status(GLL("STAT_REMOVING_CHILDREN"), False, False, False)
                ' Child rows are removed while the parent row is still in the list, before the
                ' object itself is deleted.
                DeExplode(lstExplore.FocusedItem)
                status(GLL("STAT_DELETING"), False, False, False)
                mobjDeletable.Delete()
                ' The index is saved before RemoveAt and used to focus the row above. Removing row
                ' 3 focuses row 2. Removing row 0 sets nothing here, and the ListView's own
                ' FocusedItem decides whether ItemClick fires.
                mintItemRemoved = lstExplore.FocusedItem.Index
                lstExplore.Items.RemoveAt(lstExplore.FocusedItem.Index)

                ' Set focus lstExplore to previous item
                ' Fire the lstItem_ItemClick so that it shows contents toolbar and info panel

                If mintItemRemoved > 0 Then lstExplore.FocusedItem = lstExplore.Items.Item(mintItemRemoved - 1)

                If Not lstExplore.FocusedItem Is Nothing Then
                    lstExplore_ItemClick(lstExplore.FocusedItem)
                End If


            End If
        Else
            cmdRemove_Click(mctrlWithFocus, New System.EventArgs())
        End If

        status("", False, False, False)

        ' Fault 2501 - run in loop lost control
        If lstExplore.Items.Count = 0 Then
            ' This runs after either branch, including cmdRemove_Click. An explorer left with no
            ' rows closes the form.
            Me.Close()
        Else
            Me.Activate()
        End If

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Opens the designer for the focused report, passing False to Design.
    ''' </summary>
    Public Sub mnuDesign_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDesign.Click

        Dim mobjReport As CXLentReport

        On Error GoTo ErrHandler

        status(GLL("STAT_SEEK_OBJ"), False, False, False)
        mobjReport = GetBrowseableObjectFromTag(lstExplore.FocusedItem.Tag, True)
        status(GLL("STAT_DESIGN"), False, False, False)
        mobjReport.Design(False)
        status("", False, False, False)

        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' Closing mdiMain ends the whole admin application, not just this form.
    ''' </summary>
    Public Sub mnuExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuExit.Click
        On Error GoTo ErrHandler
        mdiMain.Close()
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    Public Sub mnuHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelp.Click
        On Error GoTo ErrHandler
        ' With an empty topic, the root node and the last selected object type and object are
        ' passed, so the help shown depends on the current selection.
        modIxsaNixAdmin.OpenHelpTopic("", moIxsaNixRootNode, mstrLastSelObjectType, mobjLastSelObject)
        Exit Sub

ErrHandler:
        If AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext) = MsgBoxResult.Retry Then Resume
        status("", False, False, False)
    End Sub

    ''' <summary>
    ''' The given topic is passed with no node and empty type and object values. Called with no
    ''' argument, the topic is empty.
    ''' </summary>
    Public Overloads Sub OpenHelpTopic(Optional ByVal Topic As String = "")
        modIxsaNixAdmin.OpenHelpTopic(Topic, Nothing, "", "")
    End Sub

    ''' <summary>
    ''' The address is stored in the menu item's Tag. Under On Error Resume Next, a missing Tag or a
    ''' failed launch is silently ignored, and the status bar is not touched. The extra parentheses
    ''' pass strPath by value.
    ''' </summary>
    Public Sub mnuHelpContactUs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpContactUs.Click

        Dim strPath As String
        On Error Resume Next

        'UPGRADE_WARNING: Couldn't resolve default property of object mnuHelpContactUs.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPath = mnuHelpContactUs.Tag
        LaunchWebPage((strPath))

    End Sub

    Public Sub mnuHelpDataDictionary_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpDataDictionary.Click

        ' BICore shows the dictionary through GIntegrator, and every other case opens the address
        ' in the item's Tag. This handler has no error handling of its own.
        If modSolutionAutoConnect.IsBICore Then

            GIntegrator.ShowDataDictionary()

        Else

            Dim strDataDictionaryPath As String = mnuHelpDataDictionary.Tag
            LaunchWebPage(strDataDictionaryPath)

        End If
    End Sub

    ''' <summary>
    ''' Same Tag-driven, error-ignoring launch as mnuHelpContactUs_Click, here for the feedback
    ''' item.
    ''' </summary>
    Public Sub mnuHelpFeedback_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpFeedback.Click

        Dim strPath As String
        On Error Resume Next

        'UPGRADE_WARNING: Couldn't resolve default property of object mnuHelpFeedback.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPath = mnuHelpFeedback.Tag
        LaunchWebPage((strPath))

    End Sub

    ''' <summary>
    ''' Same Tag-driven launch, here for the info base item. Errors are ignored.
    ''' </summary>
    Public Sub mnuHelpInfoBase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpInfoBase.Click

        Dim strPath As String
        On Error Resume Next

        'UPGRADE_WARNING: Couldn't resolve default property of object mnuHelpInfoBase.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPath = mnuHelpInfoBase.Tag
        LaunchWebPage((strPath))

    End Sub

    ''' <summary>
    ''' Same Tag-driven launch, here for the powered-by item. Errors are ignored.
    ''' </summary>
    Public Sub mnuHelpPoweredBy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpPoweredBy.Click

        Dim strPath As String
        On Error Resume Next

        'UPGRADE_WARNING: Couldn't resolve default property of object mnuHelpPoweredBy.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPath = mnuHelpPoweredBy.Tag
        LaunchWebPage((strPath))

    End Sub

    ''' <summary>
    ''' Same Tag-driven launch, here for the web site item. Errors are ignored.
    ''' </summary>
    Public Sub mnuHelpWebSite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuHelpWebSite.Click

        Dim strPath As String
        On Error Resume Next

        'UPGRADE_WARNING: Couldn't resolve default property of object mnuHelpWebSite.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPath = mnuHelpWebSite.Tag
        LaunchWebPage((strPath))

    End Sub

    ''' <summary>
    ''' Same Tag-driven launch, here for the academy web site item. Errors are ignored.
    ''' </summary>
    Public Sub mnuAcademyWebSite_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAcademyWebSite.Click

        Dim strPath As String
        On Error Resume Next

        'UPGRADE_WARNING: Couldn't resolve default property of object mnuAcademyWebSite.Tag. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        strPath = mnuAcademyWebSite.Tag
        LaunchWebPage((strPath))

    End Sub

End Class
