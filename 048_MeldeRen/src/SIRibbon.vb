' Drives the add-in's ribbon: on load it reads the connection config, settles developer and X3
' mode, finds integration assemblies next to the add-in, and sets which controls are visible. Most
' button handlers pass the work to routines defined outside this class. X3 actions instead go
' through a new X3AddInIPCClient built on each click and stored in Globals.ThisAddIn.clientPipe.
' Events raised by the loaded integration bridges are queued onto Globals.ThisAddIn.Dispatcher
' rather than run where they arrive. State is shared through Globals.ThisAddIn flags (IsX3Mode,
' IsDevMode, IsX3Connected, NewReportWorkflow) and the ExcelBridges list, which Load creates
' before any bridge handler can run. ToggleX3ConnectedMode writes IsX3Connected, which
' ToggleNoDocumentLoaded reads, so their call order decides what the X3 groups show.
Imports Microsoft.Office.Tools.Ribbon
Imports Evdavia.NET.Integration.Interfaces
Imports Evdavia.NET.Publishing

Partial Public Class SIRibbon

    ''' <summary>
    ''' Reads and writes gBlnLoaded directly, with no other effect; setting it does not change any
    ''' ribbon control, so callers must also call ToggleNoDocumentLoaded to update the buttons.
    ''' </summary>
    Public Property Loaded As Boolean
        Get
            Return gBlnLoaded
        End Get
        Set(ByVal value As Boolean)
            gBlnLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Same pass-through pattern for gBlnDistLoaded; ToggleNoDistDocumentLoaded does not consult
    ''' this flag, so the distribution buttons follow only the switch passed to that method.
    ''' </summary>
    Public Property DistLoaded As Boolean
        Get
            Return gBlnDistLoaded
        End Get
        Set(ByVal value As Boolean)
            gBlnDistLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Backs gX3RibbonLoaded, which Load copies once into btnConnect.Enabled; a value set after
    ''' Load has finished does not change the button.
    ''' </summary>
    Public Property X3RibbonLoaded As Boolean
        Get
            Return gX3RibbonLoaded
        End Get
        Set(ByVal value As Boolean)
            gX3RibbonLoaded = value
        End Set
    End Property

    ''' <summary>
    ''' Runs as three separate Try blocks so that a failure in configuration or menu loading still
    ''' lets the X3 visibility step and the "no document loaded" step run. Inside the first block,
    ''' the config file must be read before IsX3Mode or IsDevMode is tested, because both flags come
    ''' from it.
    ''' </summary>
    Private Sub SIRibbon_Load(ByVal sender As System.Object, ByVal e As RibbonUIEventArgs) Handles MyBase.Load
        'Do not change this order of execution in Load (work from general environment settings outwards to UI settings) !!
        Try
            '0. Set Excel interface mode x3 connection setting, from config file
            Call Globals.ThisAddIn.LoadX3ConfigFile()
            ' Errors in mode setup or in scanning integration assemblies go to AppErrorHandler,
            ' and Load then carries on with the language resource step instead of skipping to the
            ' outer Catch.
            Try
                ' Developer mode is forced off whenever X3 mode is off, so the developer group can
                ' only appear when both flags are set in the config.
                If Globals.ThisAddIn.IsX3Mode = False Then Globals.ThisAddIn.IsDevMode = False 'ignore dev settings if pure Excel or Excel Reporting mode
                ' btnNewReport later sets this to True and btnExistingReport to False; every load
                ' starts on the existing-report path.
                Globals.ThisAddIn.NewReportWorkflow = False 'default this setting to FALSE

                ' The three test buttons start disabled in developer mode; connectComplete enables
                ' them only after a bridge reports an authorized connection.
                If Globals.ThisAddIn.IsDevMode Then
                    grpDevModeSI.Visible = True ' show Developer Mode buttons
                    btnGetData.Enabled = False
                    btnGetDocumentTest.Enabled = False
                    btnSaveDocumentTest.Enabled = False
                Else
                    grpDevModeSI.Visible = False ' may be shown in ribbon but must be explicitly switched on via Config file
                End If

                'initialize the list of Excel Integration Bridges
                Globals.ThisAddIn.ExcelBridges = New System.Collections.Generic.List(Of IExcelIntegrator)
                'Find any Excel Integration dll in the app directory and load them into the excel bridge list, attach to their events
                LoadExcelIntegrationLibraries()

            Catch ex As Exception
                Call AppErrorHandler(ex.Message)
            End Try

            ' The resource file for Excel's language is loaded before the menus and
            ' LoadToolsFields below are filled, so text looked up by those calls comes after this
            ' attempt.
            Call AttemptLoadLocalResourceFile(GetLanguageCodeFromExcel()) 'NEW WITH MSO language code API



            'Start the MeldeRentoSyracuse Bridge

            'if in X3 mode
            If Globals.ThisAddIn.IsX3Mode Then
                'Initalize X3AddInIPCClient to Syracuse Bridge
                Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)

                ' The pipe client's IsX3RibbonLoaded call runs on its own thread so Load does not
                ' block on the pipe; IsBackground lets Excel shut down even if that call has not
                ' returned.
                Dim X3PipeClientThreadStart As Threading.ThreadStart
                X3PipeClientThreadStart = New Threading.ThreadStart(AddressOf Globals.ThisAddIn.clientPipe.IsX3RibbonLoaded)
                Dim thrX3PipeClientThread As New Threading.Thread(X3PipeClientThreadStart)
                thrX3PipeClientThread.IsBackground = True
                thrX3PipeClientThread.Start()


            End If

            'Load the SI Ribbon -- SI X3 bar

            'Ribbon Menus
            LoadOnTableGrowMenu(Globals.Ribbons.SIRibbon.dropDownInsert)
            ' The grow and shrink drop-downs are filled here and again in LoadFields; their item
            ' order must match the enum values that the SelectionChanged handlers cast the
            ' selected index to.
            LoadOnTableShrinkMenu(Globals.Ribbons.SIRibbon.dropDownDelete)
            ' The two buttons are passed in as an array so LoadFinancialReportMenu can attach them
            ' to the Financial Report menu.
            LoadFinancialReportMenu(Globals.Ribbons.SIRibbon.menuFinancialReport, New RibbonButton() {Globals.Ribbons.SIRibbon.btnNewReport, Globals.Ribbons.SIRibbon.btnExistingReport})

            'Connect should not fire at all if the X3 RibbonXML is not loaded
            Me.btnConnect.Enabled = gX3RibbonLoaded

            'Load the SI Ribbon -- Excel mode
            Globals.Ribbons.SIRibbon.menuReportTools.Enabled = LoadReportToolsMenu(Globals.Ribbons.SIRibbon.menuReportTools)

            'Load Tools Tab Fields
            LoadToolsFields()

        Catch ex As Exception
            ' Any exception in this outer block skips the rest of it. For example, a failure while
            ' filling menus means LoadToolsFields is not called, but the two later Try blocks
            ' still run.
            MsgBox(ex.Message)
        End Try

        Try
            ' Cleared before the mode branch; in X3 mode ToggleX3ConnectedMode(False) then writes
            ' False again.
            Globals.ThisAddIn.IsX3Connected = False 'on Ribbon Load we always set this to false; only a Ribbon button event should set this to true
            ' X3 mode starts disconnected, with the connected-only groups and the Tools group
            ' hidden. Outside X3 mode every X3 group is hidden and btnConnect is left as the
            ' designer set it.
            If Globals.ThisAddIn.IsX3Mode Then
                '6. Check X3ModeEnabled --> InitX3Mode if yes
                Call ToggleX3ConnectedMode(False)
                grpReportToolsSI.Visible = False
            Else
                Call HideX3Buttons()
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

        Try
            ' Both tabs start in the no-document state. This call runs after the X3 step, so in X3
            ' mode it overrides grpWizardSI and menuFinancialReport using the IsX3Connected value
            ' just written.
            Call ToggleNoDocumentLoaded(True)
            Call ToggleNoDistDocumentLoaded(True)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try




    End Sub

    ''' <summary>
    ''' A switch of True means no report is loaded. Every mode-specific control is hidden first, and
    ''' then only the set that belongs to the current mode is shown when switch is False. For
    ''' example, in RDA mode with switch False, New Layout, Manage Layouts and Show Task Pane become
    ''' visible while the report-designer buttons stay hidden.
    ''' </summary>
    Public Sub ToggleNoDocumentLoaded(ByVal [switch] As Boolean)

        'Toggle out all buttons except "Launch"
        'These buttons should not be available to the user until the document is ready

        labNotLoaded.Label = GetResValue("NO_BI_REPORT_LOADED", "No BI Report Loaded")

        'Default to not visible for all of these buttons/menus mentioned above
        'This is due to some buttons and menus only being relevant depending on which Workflow and Mode the Add-in is in
        'RDA Mode -> New Layout, Mgmt Layouts, Show Task Pane
        'RD Mode -> All other buttons
        btnNewLayout.Visible = False
        ' Hiding all of these first means a change between RDA and RD mode between calls cannot
        ' leave the other mode's buttons on screen.
        btnManageLayouts.Visible = False
        btnShowTaskPane.Visible = False

        btnLaunchWizard.Visible = False
        sepOne.Visible = False
        btnDataSetup.Visible = False
        btnChangeMonth.Visible = False
        btnMappingTool.Visible = False
        btnReportingTrees.Visible = False
        btnWhatIf.Visible = False
        sepTwo.Visible = False

        ' IsRDAMode is evaluated on every call, so the visible set follows the mode at the time of
        ' the call, not at load.
        If IsRDAMode() Then
            '1. We are in RDA Mode: The Add-in can only load Layouts saved from the RDA Add-in or connecting to the same data-source/ cube
            btnNewLayout.Visible = Not [switch]
            btnManageLayouts.Visible = Not [switch]
            btnShowTaskPane.Visible = Not [switch]
        Else
            '2. We are in RD Mode: The add-in can load any Financial layout saved by an end-user
            btnLaunchWizard.Visible = Not [switch]
            sepOne.Visible = Not [switch]
            btnDataSetup.Visible = Not [switch]
            btnChangeMonth.Visible = Not [switch]
            btnMappingTool.Visible = Not [switch]
            btnReportingTrees.Visible = Not [switch]
            btnWhatIf.Visible = Not [switch]
            sepTwo.Visible = Not [switch]
        End If

        ' Quick Generate and Quick Edit are enabled and shown together, on both modes' paths.
        menuGenerate.Enabled = Not [switch]
        menuGenerate.Visible = Not [switch]
        menuEdit.Enabled = Not [switch]
        menuEdit.Visible = Not [switch]

        ' The label is the opposite of the menus: it is visible only while no report is loaded.
        ' The X3 branch below may still hide it.
        labNotLoaded.Visible = [switch]


        'New icons
        Call SwitchOldNewIcons(True)


        ' In X3 mode the label is always hidden and the BI group follows the switch. The Financial
        ' Report menu shows only in RDA mode, and then a live connection forces both visible
        ' whatever the switch says. For example, X3 plus RD mode plus connected with switch True
        ' gives grpWizardSI True, menuFinancialReport True and labNotLoaded False.
        If Globals.ThisAddIn.IsX3Mode Then

            grpWizardSI.Visible = Not [switch]
            labNotLoaded.Visible = False

            If IsRDAMode() Then
                menuFinancialReport.Visible = Not [switch]
            Else
                menuFinancialReport.Visible = False
            End If


            'Show the File Report combobox if ERP is connected
            If Globals.ThisAddIn.IsX3Connected Then
                menuFinancialReport.Visible = True

                grpWizardSI.Visible = True 'Re-show the BI Tools menu control with the FileReport combobox
            End If

        End If


    End Sub


    ''' <summary>
    ''' The True branch sets images on six controls only. The False branch also sets images on the
    ''' six tool buttons, so switching back to True leaves those tool buttons with the images the
    ''' False branch assigned.
    ''' </summary>
    Private Sub SwitchOldNewIcons(ByVal ShowNewIcons As Boolean)
        If ShowNewIcons Then
            'CURRENT SET OF NEW ICONS

            'TOOLS +
            'PUBLISHING +
            'QUICK ACTIONS +

            menuGenerate.Image = My.Resources.quick_generate
            menuEdit.Image = My.Resources.edit

            btnSendNow.Image = My.Resources.send_now
            btnSetupDistribution.Image = My.Resources.select_instructions
            btnPublishing.Image = My.Resources.manage_instructions
            btnDistSettings.Image = My.Resources.distribution_settings
        Else
            'UPDATED OLD SET ICONS

            'TOOLS
            btnLaunchWizard.Image = My.Resources.icons8_start_32_dark
            btnDataSetup.Image = My.Resources.refresh_data
            btnChangeMonth.Image = My.Resources.change_month
            btnWhatIf.Image = My.Resources.what_if
            btnMappingTool.Image = My.Resources.mappingTool
            btnReportingTrees.Image = My.Resources.repTreeFull
            'PUBLISHING + QUICK ACTIONS
            menuGenerate.Image = My.Resources.quickgenerate
            menuEdit.Image = My.Resources.quickedit

            btnSendNow.Image = My.Resources.distribution
            btnSetupDistribution.Image = My.Resources.linkSheet
            btnPublishing.Image = My.Resources.directives
            btnDistSettings.Image = My.Resources._32_settingsArrow
        End If
    End Sub

    ''' <summary>
    ''' The four distribution buttons and the label are always opposite: switch True shows only the
    ''' label, and switch False shows only the buttons. The label text is fetched again on every
    ''' call.
    ''' </summary>
    Public Sub ToggleNoDistDocumentLoaded(ByVal [switch] As Boolean)
        labDistNotLoaded.Label = GetResValue("NO_BI_REPORT_LOADED_WITH_BLANKS", "  No BI Report Loaded  ")

        btnSendNow.Visible = Not [switch]
        btnSetupDistribution.Visible = Not [switch]
        btnPublishing.Visible = Not [switch]
        btnDistSettings.Visible = Not [switch]

        labDistNotLoaded.Visible = [switch]

    End Sub

    ''' <summary>
    ''' btnConnect stays visible in both states so the user can always connect again. The switch
    ''' also becomes IsX3Connected, which later calls to ToggleNoDocumentLoaded read when they
    ''' decide whether to force the Financial Report menu and the BI group visible.
    ''' </summary>
    Public Sub ToggleX3ConnectedMode(ByVal [switch] As Boolean)
        btnConnect.Visible = True
        btnServerSettings.Visible = [switch]
        grpDataSI.Visible = [switch]
        grpDocumentSI.Visible = [switch]
        grpOptionsSI.Visible = [switch]
        Globals.ThisAddIn.IsX3Connected = [switch]

        'Hide the File Report combobox if ERP is not connected
        menuFinancialReport.Visible = [switch]

        grpWizardSI.Visible = [switch] 'Re-show the BI Tools menu control with the FileReport combobox


    End Sub

    ''' <summary>
    ''' Unlike ToggleX3ConnectedMode, this hides the whole group that holds btnConnect and leaves
    ''' IsX3Connected unchanged.
    ''' </summary>
    Public Sub HideX3Buttons()
        grpSageERPX3SI.Visible = False
        grpDataSI.Visible = False
        grpDocumentSI.Visible = False
        grpOptionsSI.Visible = False

        'Hide the File Report combobox if ERP is not connected
        menuFinancialReport.Visible = False

    End Sub

    ''' <summary>
    ''' Changes only whether Save to X3 can be clicked, not whether it is shown.
    ''' </summary>
    Public Sub EnableDisableSaveToX3(ByVal blnEnable As Boolean)
        btnSaveToX3.Enabled = blnEnable
    End Sub

    ''' <summary>
    ''' IsEvoMode and IsPartnerMode are reset to False before each launch from this button, so
    ''' values set earlier by other code do not carry into this wizard run.
    ''' </summary>
    Private Sub btnLaunchWizard_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnLaunchWizard.Click
        Try
            ' Determine mode.
            IsEvoMode = False
            IsPartnerMode = False
            Call LaunchWizard()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTN_LAUNCH_WIZARD", "Error Occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' Errors from RefreshData are shown through AppErrorHandler2 with a localized title; the
    ''' ribbon state is left unchanged.
    ''' </summary>
    Private Sub btnDataSetup_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnDataSetup.Click
        Try
            Call RefreshData()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("REFRESH_DATA_ERROR", "Refresh Data"))
        End Try
    End Sub


    ''' <summary>
    ''' The what-if pane is shown with fixed arguments; any error it raises is reported with its own
    ''' resource key.
    ''' </summary>
    Private Sub btnWhatIf_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnWhatIf.Click
        Try
            Call ShowTaskPaneWhatIf(500, 264, False)
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNWHATIF_CLICK", "Error Occurred"))
        End Try
    End Sub

    Private Sub btnChangeMonth_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnChangeMonth.Click
        Try
            Call ShowChangeMonth()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNCHANGEMONTH_CLICK", "Error Occurred"))
        End Try
    End Sub


    ''' <summary>
    ''' Forces a full collection and then waits for finalizers, so objects that only finalization
    ''' releases, such as wrappers around COM objects, are let go before the handler returns.
    ''' </summary>
    Private Sub btnClean_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnClean.Click
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNCLEAN_CLICK", "Error Occurred"))
        End Try
    End Sub


    ''' <summary>
    ''' Excel is acquired through GetExcelApplication, and a failure there is shown as a critical
    ''' message. The Finally block drops the reference and forces a collection on every path, so the
    ''' COM reference is released whether or not the mapper opened.
    ''' </summary>
    Private Sub btnMappingTool_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnMappingTool.Click
        Dim curExcel As Object = Nothing
        Try
            Try
                curExcel = GetExcelApplication("")
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("ERROR_ACQUIRING_EXCEL", "Error Acquiring Excel"))
            End Try
            Globals.ThisAddIn.ShowMapper(curExcel.ActiveWorkbook)
        Catch ex As Exception
        Finally
            curExcel = Nothing
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        End Try
    End Sub

    ''' <summary>
    ''' AssertNoOtherReportingTreeWindowsOpen allows only one tree window. The form is shown modally
    ''' and disposed in Finally, including when ShowDialog throws.
    ''' </summary>
    Private Sub btnReportingTrees_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnReportingTrees.Click
        Dim treeWizard As frmManageReportingTrees = Nothing
        Try
            If AssertNoOtherReportingTreeWindowsOpen() Then
                treeWizard = New frmManageReportingTrees()
                treeWizard.ShowDialog()
            End If
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNREPORTINGTREES_CLICK", "Error Occurred"))
        Finally
            If treeWizard IsNot Nothing Then
                treeWizard.Dispose()
                treeWizard = Nothing
            End If
        End Try
    End Sub

    'Accounts Ribbon

    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnConnect.Click

        ' Each X3 handler builds a new X3AddInIPCClient for the pipe name and replaces
        ' Globals.ThisAddIn.clientPipe, so the shared reference always points at the client from
        ' the most recent action.
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Connect is sent on the freshly built client; handlers such as Settings or SaveToX3
            ' likewise act on their own new client, not on this one.
            Globals.ThisAddIn.clientPipe.Connect()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub btnServerSettings_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnServerSettings.Click
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Server Settings goes over a new client in the same way as Connect; it is only
            ' visible while connected, because ToggleX3ConnectedMode drives its visibility.
            Globals.ThisAddIn.clientPipe.ServerSettings()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSettings_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnSettings.Click
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Settings uses the same new-client-per-click pattern.
            Globals.ThisAddIn.clientPipe.Settings()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnRefreshAll_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnRefreshAll.Click
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Refresh All uses the same pattern and sends no data of its own; the action runs over
            ' the pipe.
            Globals.ThisAddIn.clientPipe.RefreshAll()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnSaveToX3_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnSaveToX3.Click
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Unlike the other X3 handlers, this one reports a failure through AppErrorHandler2.
            Globals.ThisAddIn.clientPipe.SaveToX3()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNSAVETOX3_CLICK", "Error Occurred"))
        End Try
    End Sub

    Private Sub chkShowActionPanel_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles chkShowActionPanel.Click
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Checked already holds the state after the click, so the new value is what goes over
            ' the pipe.
            Globals.ThisAddIn.clientPipe.ToggleShowActionPanel(Me.chkShowActionPanel.Checked)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dropDownInsert_SelectionChanged(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles dropDownInsert.SelectionChanged
        Try

            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)

            ' The selected index is cast straight to the OnTableGrow enum, so item N of the
            ' drop-down maps to the enum member whose value is N; for example, the first item
            ' (index 0) sends the member with value 0.
            Globals.ThisAddIn.clientPipe.OnTableGrow(CType(Me.dropDownInsert.SelectedItemIndex, FenlaVan.Request.OnTableGrow))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub dropDownDelete_SelectionChanged(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles dropDownDelete.SelectionChanged
        Try
            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Same index-to-enum cast for OnTableShrink, so the drop-down filled by
            ' LoadOnTableShrinkMenu must keep the enum's order.
            Globals.ThisAddIn.clientPipe.OnTableShrink(CType(Me.dropDownDelete.SelectedItemIndex, FenlaVan.Request.OnTableShrink))
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnNewReport_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnNewReport.Click
        Try
            ' In developer mode the user is warned first, but the new-report workflow is still
            ' selected afterwards.
            If Globals.ThisAddIn.IsDevMode Then
                AppInfoMessage(GetResValue("EVDAVIAWIZARD_RIBBON_NEWRERORTINDEVMODE", "You are running in Developer Mode, please note that the standard application workflow may not function correctly in this mode."), GetResValue("EVDAVIAWIZARD_RIBBON_NEWRERORTINDEVMODE_TITLE", "Developer Mode"))
            End If
            ' Read elsewhere to choose the report workflow; Load resets it to False, and
            ' btnExistingReport sets it back to False.
            Globals.ThisAddIn.NewReportWorkflow = True

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnExistingReport_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnExistingReport.Click
        Try
            ' Selects the existing-report workflow, which is also the value Load starts with.
            Globals.ThisAddIn.NewReportWorkflow = False

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub btnNewLayout_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnNewLayout.Click
        ' Unlike btnLaunchWizard, this has no Try and does not reset IsEvoMode or IsPartnerMode
        ' before launching.
        LaunchWizard()

    End Sub

    Private Sub btnManageLayouts_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnManageLayouts.Click
        ' Opens the wizard in its load mode directly; any exception goes back to the ribbon
        ' framework.
        LaunchWizardForLoad()

    End Sub

    Private Sub btnShowTaskPane_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnShowTaskPane.Click
        ' Shared with bridge_RibbonUI_ShowTaskPane, which queues the same method onto the
        ' dispatcher.
        ShowTaskPane()
    End Sub

    ''' <summary>
    ''' Asks the RDA add-in to show its task pane on a separate thread, which is not marked as
    ''' background. After a fixed wait the client's Error is checked. A timeout becomes the error
    ''' from GetRDABridgeTimeOutError, and any other recorded error is rethrown so the Catch below
    ''' reports it.
    ''' </summary>
    Private Sub ShowTaskPane()
        Try
            Dim rdaIPCClient As New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient
            Dim showRDAAddInTaskPane As Threading.ThreadStart
            showRDAAddInTaskPane = New Threading.ThreadStart(AddressOf rdaIPCClient.ShowTaskPane)
            Dim thrshowRDAAddInTaskPane As New Threading.Thread(showRDAAddInTaskPane)
            thrshowRDAAddInTaskPane.Start()

            ' Only an error the client has recorded by the end of this 1200 ms wait is reported to
            ' the user.
            System.Threading.Thread.Sleep(1200)
            If rdaIPCClient.Error IsNot Nothing Then
                If TypeOf rdaIPCClient.Error Is TimeoutException Then
                    Throw GetRDABridgeTimeOutError()
                Else
                    Throw rdaIPCClient.Error
                End If
            End If
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNSHOWTASKPANE_CLICK", "Error Occurred"))
        End Try

    End Sub

    Private Sub btnSageIntelligenceSettings_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnSageIntelligenceSettings.Click
        Try
            'Initalize X3AddInIPCClient to Syracuse Bridge
            Globals.ThisAddIn.clientPipe = New FenlaVan.X3AddInIPCClient(Globals.ThisAddIn.PipeName)
            ' Uses the same new-client-per-click pattern as the other X3 actions.
            Globals.ThisAddIn.clientPipe.SageIntelligenceSettings()
        Catch ex As Exception

        End Try
    End Sub


    'PUBLISHING
    '----------

    Private Sub btnPublishing_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnPublishing.Click
        ' Shared with bridge_RibbonUI_ManageInstructions, so the ribbon button and the bridge open
        ' the same dialog.
        RunManageInstructions()
    End Sub

    ''' <summary>
    ''' Opens the instructions dialog only when AssertNoOtherDistributionWindowsOpen passes. The
    ''' dialog is modal and is disposed in Finally even if ShowDialog throws.
    ''' </summary>
    Private Sub RunManageInstructions()
        Dim objFrmManageDistributionDirectives As frmManageDistributionDirectives = Nothing
        Try
            If AssertNoOtherDistributionWindowsOpen() Then
                objFrmManageDistributionDirectives = New frmManageDistributionDirectives()
                objFrmManageDistributionDirectives.ShowDialog()
            End If
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNPUBLISHING_CLICK", "Error Occurred"))
        Finally
            If objFrmManageDistributionDirectives IsNot Nothing Then
                objFrmManageDistributionDirectives.Dispose()
                objFrmManageDistributionDirectives = Nothing
            End If
        End Try
    End Sub

    Private Sub btnSendNow_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnSendNow.Click
        Try
            ' Shared with bridge_RibbonUI_SendNow; here errors are shown with this button's own
            ' title.
            RunSendNow()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNSENDNOW_CLICK", "Error Occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' DistributeReports leaves its outcome in AppDomain data slots, which are read back here.
    ''' CBool of an unset slot (Nothing) is False, so when the flag was never written no dialog
    ''' appears. When it is True, the summary text in PublishingErrors is shown in a scrollable
    ''' dialog.
    ''' </summary>
    Private Sub RunSendNow()
        DistributeReports()

        Dim blnPublishingErrors As Object = AppDomain.CurrentDomain.GetData("PublishingErrorsOccurred")
        Dim strPublishingErrors As String = AppDomain.CurrentDomain.GetData("PublishingErrors")
        Dim strPublishingErrorsDetailed As String = AppDomain.CurrentDomain.GetData("PublishingErrorsDetailed")

        If CBool(blnPublishingErrors) = True Then

            Dim objFrmCustomMsgBox As frmScrollableMsgBox = Nothing
            objFrmCustomMsgBox = New frmScrollableMsgBox(GetResValue("SEND_COMPLETE", "Send Complete"), strPublishingErrors, GetResValue("EVDAVIAWIZARD_RIBBON_SENDNOWCOMPLETE_OK", "OK"), GetResValue("EVDAVIAWIZARD_RIBBON_SENDNOWCOMPLETE_CANCEL", "Cancel"), GetResValue("SEND_COMPLETED_AND_FOLLOWING_ERRORS", "The send completed and the following errors occurred during sending"), "", True)

            objFrmCustomMsgBox.ShowDialog()

        End If

    End Sub

    Private Sub btnDrillDown_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnDrillDown.Click
        Try

            ' The Excel language code is fetched first because the drill-down object must be
            ' initialized with it before ReportTools_Drill runs.
            Dim strLanguageCode As String = GetLanguageCodeFromExcel()

            Dim objActivateDrillDown = New PLDRILL.CEvents
            If Not (objActivateDrillDown Is Nothing) Then
                objActivateDrillDown.Init_Class_Lang(strLanguageCode)
                ' Drills on the active workbook at the time of the click.
                objActivateDrillDown.ReportTools_Drill(Globals.ThisAddIn.Application.ActiveWorkbook)
            End If

        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNDRILLDOWN_CLICK", "Error Occurred"))
        End Try
    End Sub

    Private Sub btnSetupDistribution_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnSetupDistribution.Click
        Try
            ' Shared with bridge_RibbonUI_SelectInstructions.
            RunSetupDistribution()
        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNSETUPDISTRIBUTION_CLICK", "Error Occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' The selection form is shown only when at least one distribution instruction exists;
    ''' otherwise the user is told to create one with Manage Instructions.
    ''' </summary>
    Private Sub RunSetupDistribution()

        If HasDistributionInstructions() Then
            ShowSetupDistribution()
        Else
            AppInfoMessage(GetResValue("NO_DISTRIBUTION_INSTRUCTIONS", "No Distribution Instructions available. Please create Distribution Instruction(s) using Manage Instructions."), GetResValue("SELECT_DISTRIBUTION_INSTRUCTIONS_EVDAVIARIBBON_BTNSETUPDISTRIBUTION_CLICK", "Select Distribution Instruction(s)"))
        End If

    End Sub

    Private Sub btnDistSettings_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnDistSettings.Click
        Try
            ' Errors from the settings form are reported with this button's resource key.
            ShowSettingsDistribution()

        Catch ex As Exception
            Call AppErrorHandler2(ex, GetResValue("ERROR_OCCURRED_BTNDISTSETTINGS_CLICK", "Error Occurred"))
        End Try
    End Sub

    ''' <summary>
    ''' Uses GetResValueLocal rather than GetResValue, and is called near the end of Load after the
    ''' local resource file has been attempted.
    ''' </summary>
    Public Sub LoadToolsFields()
        btnDrillDown.Label = GetResValueLocal("RIBBONDESIGNER_DRILL_DOWN", "Drill Down")
        menuReportTools.Label = GetResValueLocal("RIBBONDESIGNER_MORE_TOOLS", "More")
        grpReportToolsSI.Label = GetResValueLocal("RIBBONDESIGNER_TOOLS", "Tools")
    End Sub

    'Sets the ribbon fields to the language present in Excel
    Public Sub LoadFields()
        ' The tab caption is a fixed string and is not looked up in the resources.
        TabSI.Label = "SI Tools"

        ' "Distribution" Tab

        'Distribution
        grpDistributionSI.Label = GetResValue("RIBBONDESIGNER_DISTRIBUTION", "Distribution")

        'Send Now Btn in Distribution Tab
        btnSendNow.Label = GetResValue("RIBBONDESIGNER_SEND_NOW", "   Send        Now     ")
        btnSendNow.ScreenTip = GetResValue("RIBBONDESIGNER_SEND_NOW_TIP", "Send Now")
        btnSendNow.SuperTip = GetResValue("RIBBONDESIGNER_DISTRIBUTES_ANY_WORKSHEETS", "Distributes any worksheets in the current workbook that have been selected for distribution.")

        'Publishing Btn in Distribution Tab
        btnPublishing.Label = GetResValue("RIBBONDESIGNER_MANAGE_INSTRUCTIONS", "Manage Instructions")
        btnPublishing.ScreenTip = GetResValue("RIBBONDESIGNER_MANAGE_DISTRIBUTION_INSTRUCTIONS", "Manage Distribution Instructions")
        btnPublishing.SuperTip = GetResValue("RIBBONDESIGNER_CREATE_NEW_AND_MANAGE_EXISTING_DISTRIBUTION_INSTRUCTIONS", "Create new and manage existing Distribution Instructions.")

        'Setup Distribution Btn in Distribution Tab
        btnSetupDistribution.Label = GetResValue("RIBBONDESIGNER_SELECT_INSTRUCTIONS", "Select Instructions")
        btnSetupDistribution.ScreenTip = GetResValue("RIBBONDESIGNER_SELECT_DISTRIBUTION_INSTRUCTIONS", "Select Distribution Instructions")
        btnSetupDistribution.SuperTip = GetResValue("RIBBONDESIGNER_SELECT_WHICH_DISTRIBUTION_INSTRUCTIONS", "Select which Distribution Instruction(s) must be used and specify which worksheets within the current workbook must be sent via each Distribution Instruction.")

        'Distribution Settings Btn in Distribution Tab
        btnDistSettings.Label = GetResValue("RIBBONDESIGNER_DISTRIBUTION_SETTINGS", "Distribution Settings")
        btnDistSettings.ScreenTip = GetResValue("RIBBONDESIGNER_DISTRIBUTION_SETTINGS_TIP", "Distribution Settings")
        btnDistSettings.SuperTip = GetResValue("RIBBONDESIGNER_CONFIGURE_SETTINGS", "Configure settings for email distribution.")

        'Label to indicate "No BI Report Loaded" in the Distribution Tab
        labDistNotLoaded.Label = GetResValue("RIBBONDESIGNER_NO_BI_REPORT_LOADED1", "  No BI Report Loaded  ")

        ' One heading string is fetched and used as the BI group label.
        Dim strBIReports As String = GetResValue("SKIN_RIBBON_GROUP_HEADING_TEXT", "BI Reports")
        grpWizardSI.Label = strBIReports

        'Launch Btn in Reports Tab
        btnLaunchWizard.Label = GetResValue("RIBBONDESIGNER_LAUNCH", "Launch")
        btnLaunchWizard.ScreenTip = GetResValue("RIBBONDESIGNER_LAUNCH_REPORT_GENERATOR", "Launch Report Generator")
        btnLaunchWizard.SuperTip = GetResValue("RIBBONDESIGNER_LAUNCH_REPORT_DESIGNER", "Launch the Report Designer to create new report layouts or edit, copy and delete existing report layouts.")

        'Refresh Data Btn in Report Tab
        btnDataSetup.Label = GetResValue("RIBBONDESIGNER_REFRESH_DATA", "Refresh Data")
        btnDataSetup.ScreenTip = GetResValue("RIBBONDESIGNER_REFRESH_DATA_TIP", "Refresh Data")
        btnDataSetup.SuperTip = GetResValue("RIBBONDESIGNER_REFRESH_REPORT_DATA", "Refresh report data from data source.")

        'Change Month Btn in Reports Tab
        btnChangeMonth.Label = GetResValue("RIBBONDESIGNER_CHANGE_MONTH", "Change Month")
        btnChangeMonth.ScreenTip = GetResValue("RIBBONDESIGNER_CHANGE_MONTH_TIP", "Change Month")

        'Label to indicate "No BI Report Loaded" in the Reports Tab
        labNotLoaded.Label = GetResValue("RIBBONDESIGNER_NO_BI_REPORT_LOADED2", "No BI Report Loaded")

        'What-If Analyzer Btn in Reports Tab
        btnWhatIf.Label = GetResValue("RIBBONDESIGNER_WHAT_IF_ANALYZER", "What If Analyzer")
        btnWhatIf.ScreenTip = GetResValue("RIBBONDESIGNER_WHAT_IF_ANALYZER_TIP", "What If Analyzer")
        btnWhatIf.SuperTip = GetResValue("RIBBONDESIGNER_DYNAMICALLY_CHANGE_FIGURES", "Dynamically change figures in your generated layouts and thus assist you when forecasting/ budgeting or creating projections.")

        'Mapping Tool Btn in Reports Tab
        btnMappingTool.Label = GetResValue("RIBBONDESIGNER_MAPPING_TOOL", "Mapping Tool")
        btnMappingTool.ScreenTip = GetResValue("RIBBONDESIGNER_MAPPING_TOOL_TIP", "Mapping Tool")
        btnMappingTool.SuperTip = GetResValue("RIBBONDESIGNER_MAP_SOURCE_SYSTEM_CATEGORIES", "Map source system categories to reporting groups.")

        'Reporting Trees Btn in Reports Tab
        btnReportingTrees.Label = GetResValue("RIBBONDESIGNER_REPORTING_TREES", "Reporting Trees")
        btnReportingTrees.ScreenTip = GetResValue("RIBBONDESIGNER_REPORTING_TREES_TIP", "Reporting Trees")
        btnReportingTrees.SuperTip = GetResValue("RIBBONDESIGNER_CREATE_NEW_AND_MANAGE_EXISTING_REPORTING_TREES", "Create new and manage existing Reporting Trees for organizational reporting.")


        'Quick Generate Btn in Reports Tab
        menuGenerate.Label = GetResValue("RIBBONDESIGNER_QUICK_GENERATE", "Quick Generate")
        menuGenerate.ScreenTip = GetResValue("RIBBONDESIGNER_GENERATE_A_SAVED_LAYOUT", "Generate a Saved Layout")
        menuGenerate.SuperTip = GetResValue("RIBBONDESIGNER_IMMEDIATELY_GENERATE_EXISTING_REPORT", "Immediately generate an existing report layout.")

        'Quick Edit Btn in Reports Tab
        menuEdit.Label = GetResValue("RIBBONDESIGNER_QUICK_EDIT", "Quick" & vbNewLine & "    Edit   ")
        menuEdit.ScreenTip = GetResValue("RIBBONDESIGNER_EDIT_A_SAVED_LAYOUT", "Edit a Saved Layout")
        menuEdit.SuperTip = GetResValue("RIBBONDESIGNER_EDIT_AN_EXISTING_REPORT_LAYOUT", "Edit an existing report layout.")

        '"Clean" Btn in Reports Tab
        btnClean.Label = GetResValue("RIBBONDESIGNER_CLEAN", "Clean")

        'add localization for the RibbonDesigner fields
        btnDrillDown.ScreenTip = GetResValue("EVDAVIAWIZARD_THISADDIN_ADDDRILLDOWNMENUITEMTOCONTEXTMENU_DRILL_DOWN_SCREENTIP", "Drill Down")

        ' The ScreenTip and SuperTip of More Tools come from separate keys, so only the SuperTip
        ' carries the longer text.
        menuReportTools.ScreenTip = GetResValue("EVDAVIAWIZARD_THISADDIN_MORETOOLSMENUITEMTOCONTEXTMENU_DRILL_DOWN_SCREENTIP", "More")
        menuReportTools.SuperTip = GetResValue("EVDAVIAWIZARD_THISADDIN_MORETOOLSMENUITEMTOCONTEXTMENU_DRILL_DOWN_SUPERTIP", "More Tools")

        ' Group labels are set even when the groups are hidden, so they are already localized when
        ' ToggleX3ConnectedMode shows them.
        grpSageERPX3SI.Label = GetResValue("RIBBONDESIGNER_GROUP_SAGEERPX3", "Sage ERP X3")
        grpDataSI.Label = GetResValue("RIBBONDESIGNER_GROUP_DATA", "Data")
        grpDocumentSI.Label = GetResValue("RIBBONDESIGNER_GROUP_DOCUMENT", "Document")
        grpOptionsSI.Label = GetResValue("RIBBONDESIGNER_GROUP_OPTIONS", "Options")

        ' Connect, like LoadToolsFields, reads through GetResValueLocal; the other X3 buttons use
        ' GetResValue.
        btnConnect.Label = GetResValueLocal("RIBBONDESIGNER_BUTTON_CONNECT", "Connect")
        btnConnect.ScreenTip = GetResValueLocal("RIBBONDESIGNER_BUTTON_CONNECT_SCREENTIP", "Connect")
        btnServerSettings.Label = GetResValue("RIBBONDESIGNER_BUTTON_SERVERSETTINGS", "Server Settings")
        btnServerSettings.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_SERVERSETTINGS_SCREENTIP", "Server Settings")
        btnSettings.Label = GetResValue("RIBBONDESIGNER_BUTTON_SETTINGS", "Settings")
        btnSettings.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_SETTINGS_SCREENTIP", "Settings")
        btnRefreshAll.Label = GetResValue("RIBBONDESIGNER_BUTTON_REFRESHALL", "Refresh All")
        btnRefreshAll.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_REFRESHALL_SCREENTIP", "Refresh All")
        btnSaveToX3.Label = GetResValue("RIBBONDESIGNER_BUTTON_SAVETOX3", "Save to X3")
        btnSaveToX3.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_SAVETOX3_SCREENTIP", "Save to X3")
        chkShowActionPanel.Label = GetResValue("RIBBONDESIGNER_BUTTON_SHOWACTIONPANEL", "Show Action Panel")
        chkShowActionPanel.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_SHOWACTIONPANEL_SCREENTIP", "Show Action Panel")
        dropDownInsert.Label = GetResValue("RIBBONDESIGNER_FIELD_ONTABLEGROW", "On table grow")
        ' The drop-down is refilled right after it is relabeled, so calling LoadFields after Load
        ' fills the grow and shrink lists again.
        LoadOnTableGrowMenu(Me.dropDownInsert)
        dropDownDelete.Label = GetResValue("RIBBONDESIGNER_FIELD_ONTABLESHRINK", "On table shrink")
        LoadOnTableShrinkMenu(Me.dropDownDelete)
        menuFinancialReport.Label = GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT", "Financial Report")
        ' The ScreenTip reuses the Label's key, so both always show the same text.
        menuFinancialReport.ScreenTip = GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT", "Financial Report")
        btnNewLayout.Label = GetResValue("RIBBONDESIGNER_BUTTON_NEWLAYOUT", "New Layout")
        btnNewLayout.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_NEWLAYOUT_SCREENTIP", "New Layout")
        btnExistingReport.Label = GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_EXISTINGREPORT", "Existing Report")
        btnExistingReport.ScreenTip = GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_EXISTINGREPORT_SCREENTIP", "Existing Report")
        btnNewReport.Label = GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_NEWREPORT", "New Report")
        btnNewReport.ScreenTip = GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_NEWREPORT_SCREENTIP", "New Report")
        btnManageLayouts.Label = GetResValue("RIBBONDESIGNER_BUTTON_MANAGELAYOUTS", "Manage Layouts")
        btnManageLayouts.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_MANAGELAYOUTS_SCREENTIP", "Manage Layouts")
        btnShowTaskPane.Label = GetResValue("RIBBONDESIGNER_BUTTON_SHOWTASKPANE", "Show Task Pane")
        btnShowTaskPane.ScreenTip = GetResValue("RIBBONDESIGNER_BUTTON_SHOWTASKPANE_SCREENTIP", "Show Task Pane")

    End Sub

#Region "EVDAVIA.NET IMPLEMENTED IN EXCEL DESIGNER"

    ''' <summary>
    ''' Public entry used by Load; Load must have created ExcelBridges first, because each library
    ''' found is added to that list.
    ''' </summary>
    Public Sub LoadExcelIntegrationLibraries()

        LoadValidConfigurationAssemblies()

    End Sub

    ''' <summary>
    ''' Find and attempt to load all Integration Assemblies that have an .excelconfig file present
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadValidConfigurationAssemblies()
        ' Looks only in the add-in's base directory, and each config file names its assembly by
        ' sharing its base name.
        Dim configFiles() As String = IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.excelconfig")
        If Not configFiles Is Nothing AndAlso configFiles.Length > 0 Then
            Dim loadedAssembly As System.Reflection.Assembly
            For Each configFile As String In configFiles
                ' The path is derived by text replacement; for example, a file Foo.excelconfig in
                ' the base directory gives Foo.dll there. A config file with no matching dll is
                ' skipped.
                Dim assemblyPath = configFile.Replace(".excelconfig", ".dll")
                If IO.File.Exists(assemblyPath) Then
                    'Try loading the assembly
                    Try
                        ' An assembly that fails to load is skipped, and scanning moves on to the
                        ' next config file.
                        loadedAssembly = System.Reflection.Assembly.LoadFile(assemblyPath)
                    Catch exAssembly As Exception
                        'Skip this assembly
                        Continue For
                    End Try

                    Dim classTypes() As Type = loadedAssembly.GetTypes
                    Dim integrationClassFound As Boolean = False
                    For Each classType As Type In classTypes
                        ' Only types whose direct base is Evdavia.NET.Integration.Excel.Base
                        ' qualify, and only the first such type in each assembly is loaded.
                        If classType.BaseType IsNot Nothing AndAlso classType.BaseType Is GetType(Global.Evdavia.NET.Integration.Excel.Base) Then
                            If Not integrationClassFound Then
                                ' Passes the type's full name so LoadExcelIntegrationLibrary can
                                ' create it by name from the same path.
                                LoadExcelIntegrationLibrary(assemblyPath, classType.FullName)
                                integrationClassFound = True
                            End If
                        End If
                    Next

                End If


            Next
        End If

    End Sub

    ''' <summary>
    ''' Creates the named type by reflection and assigns it to IExcelIntegrator. An unknown class
    ''' name gives Nothing and the explicit exception; a type that does not implement the interface
    ''' fails on the conversion. Either exception leaves this method before the bridge is subscribed
    ''' or added. From Load it reaches AppErrorHandler, and config files not yet scanned are not
    ''' loaded.
    ''' </summary>
    Public Sub LoadExcelIntegrationLibrary(AssemblyName As String, IntegrationClassName As String)

        Dim bridge As IExcelIntegrator = System.Reflection.Assembly.LoadFile(AssemblyName).CreateInstance(IntegrationClassName)
        If bridge Is Nothing Then
            Throw New Exception("Could not load " & IntegrationClassName & " from the assembly " & AssemblyName & ". Please make sure the class exists in the assembly.")
        End If

        'subscribe to Excel Events
        AddHandler bridge.ExcelEvents.SaveDocumentComplete, AddressOf bridge_SaveDocumentComplete
        AddHandler bridge.ExcelEvents.GetDocumentComplete, AddressOf bridge_GetDocumentComplete
        AddHandler bridge.ExcelEvents.GetDataComplete, AddressOf bridge_GetDataComplete
        AddHandler bridge.ExcelEvents.ConnectComplete, AddressOf bridge_ConnectComplete


        'subscribe to Excel Ribbon Events
        AddHandler bridge.RibbonUI.NewLayout, AddressOf bridge_RibbonUI_NewLayout
        AddHandler bridge.RibbonUI.ManageLayouts, AddressOf bridge_RibbonUI_ManageLayouts
        AddHandler bridge.RibbonUI.QuickGenerateLayout, AddressOf bridge_RibbonUI_QuickGenerateLayout
        AddHandler bridge.RibbonUI.QuickEditLayout, AddressOf bridge_RibbonUI_QuickEditLayout
        AddHandler bridge.RibbonUI.ShowTaskPane, AddressOf bridge_RibbonUI_ShowTaskPane
        AddHandler bridge.RibbonUI.GetLayouts, AddressOf bridge_RibbonUI_GetLayouts

        ' Distribution requests reuse RunSendNow, RunSetupDistribution, RunManageInstructions and
        ' ShowSettingsDistribution.
        AddHandler bridge.RibbonUI.SendNow, AddressOf bridge_RibbonUI_SendNow
        AddHandler bridge.RibbonUI.SelectInstructions, AddressOf bridge_RibbonUI_SelectInstructions
        AddHandler bridge.RibbonUI.ManageInstructions, AddressOf bridge_RibbonUI_ManageInstructions
        AddHandler bridge.RibbonUI.DistributionSettings, AddressOf bridge_RibbonUI_DistributionSettings

        'subscribe to Excel Workbook Events
        AddHandler bridge.WorkbookEvents.TriggerDataLoad, AddressOf bridge_WorkbookEvents_TriggerDataLoad

        'Store a reference of a loaded bridge for future reference/execution
        Globals.ThisAddIn.ExcelBridges.Add(bridge)

    End Sub

    Private Function GetBIToolsVisibility() As Boolean
        Dim BIToolsVisible As Boolean = False

        'If there are no LoadedEvdaviaExcelBridges, we presume the BI Tools should be visible so that we can load the files
        If Globals.ThisAddIn.ExcelBridges.Count = 0 Then
            BIToolsVisible = True
        Else
            For Each item As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
                If item.RibbonUI.ShowBITools Then
                    BIToolsVisible = True
                    Exit For
                End If
            Next
        End If

        Return BIToolsVisible
    End Function

    ''' <summary>
    ''' BeginInvoke only queues the call, so this Try catches failures to queue; an exception inside
    ''' LaunchWizard itself is not caught here.
    ''' </summary>
    Private Sub bridge_RibbonUI_NewLayout()
        Try
            ' Running on the add-in's dispatcher keeps the wizard on that thread rather than on
            ' the thread the bridge raised the event from.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf LaunchWizard))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub bridge_RibbonUI_ManageLayouts()
        Try
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf LaunchWizardForLoad))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub bridge_RibbonUI_QuickGenerateLayout(ByVal LayoutName As String)
        Try
            ' The layout name goes in as the only element of the argument array, matching the
            ' single string parameter of StringParameterDelegate.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New StringParameterDelegate(AddressOf GenerateLayout), New Object() {LayoutName})
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub bridge_RibbonUI_QuickEditLayout(ByVal LayoutName As String)
        Try
            ' Same single-argument pattern, routed to EditLayout.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New StringParameterDelegate(AddressOf EditLayout), New Object() {LayoutName})
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub bridge_RibbonUI_ShowTaskPane()
        Try
            ' Queues the same ShowTaskPane used by btnShowTaskPane, including its wait and error
            ' check.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf ShowTaskPane))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub bridge_WorkbookEvents_TriggerDataLoad()
        Try
            ' Queued onto the dispatcher, so TriggerDataLoad starts its thread from the
            ' dispatcher's thread.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf TriggerDataLoad))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Starts the RDA add-in's data load on a background thread and returns at once. Exceptions
    ''' thrown on that thread are outside this Try; only failures in creating or starting the thread
    ''' are caught.
    ''' </summary>
    Private Sub TriggerDataLoad()
        Try
            'Initalize RDAIPCClient to RDA Add-in
            Dim showRDAAddInTaskPane As Threading.ThreadStart
            showRDAAddInTaskPane = New Threading.ThreadStart(AddressOf New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient().StartRDAddInDataLoad)
            Dim thrshowRDAAddInTaskPane As New Threading.Thread(showRDAAddInTaskPane)
            thrshowRDAAddInTaskPane.IsBackground = True
            thrshowRDAAddInTaskPane.Start()

        Catch exVSTO As Exception
            'Nothing to do here
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other bridge handlers, this one blocks: it waits for GetLayoutList to finish on
    ''' the dispatcher and returns its result. The caller always gets a list, which is empty on
    ''' failure or when GetLayoutList gives Nothing.
    ''' </summary>
    Private Function bridge_RibbonUI_GetLayouts() As Generic.List(Of String)
        Dim Layouts As Generic.List(Of String) = Nothing
        Try
            Dim invokeRequest = Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessReturnsStringListDelegate(AddressOf GetLayoutList))
            invokeRequest.Wait()
            Layouts = invokeRequest.Result

        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try

        ' Guarantees a non-Nothing return, so the bridge never has to check for Nothing.
        If Layouts Is Nothing Then Layouts = New Generic.List(Of String)

        Return Layouts
    End Function

    '---------Distribution
    ' Distribute reports
    Private Sub bridge_RibbonUI_SendNow()
        Try
            ' Queues the same RunSendNow that btnSendNow calls, so error summaries appear the same
            ' way for both.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf RunSendNow))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    ' Setup distribution
    Private Sub bridge_RibbonUI_SelectInstructions()
        Try
            ' Queues RunSetupDistribution, which checks for instructions before showing the form.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf RunSetupDistribution))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    ' Manage publishing directives
    Private Sub bridge_RibbonUI_ManageInstructions()
        Try
            ' Queues RunManageInstructions, with its single-window guard.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf RunManageInstructions))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    ' Setup distribution settings
    Private Sub bridge_RibbonUI_DistributionSettings()
        Try
            ' Queues the distribution settings form onto the dispatcher.
            Globals.ThisAddIn.Dispatcher.BeginInvoke(New ParameterlessDelegate(AddressOf ShowSettingsDistribution))
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

#Region "Get Data Flow Test"
    Private Sub btnGetData_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnGetData.Click
        Try
            ' Test buttons exist for the developer group; this one stays disabled until
            ' connectComplete enables it.
            executeBridgeGetData()
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Each bridge may veto through BeforeGetData. eAbort skips only that bridge, and the loop
    ''' moves on to the rest.
    ''' </summary>
    Private Sub executeBridgeGetData()
        ' Each bridge answers through its GetDataComplete event, which loads the sheet.
        Dim sheetData As IExcelSheet = Nothing
        For Each objBridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
            If objBridge.ExcelEvents.BeforeGetData() <> ExcelContinuationAction.eAbort Then objBridge.ExcelEvents.GetData(sheetData)
        Next
    End Sub
    ''' <summary>
    ''' Copies the bridge's rows into a new hidden worksheet, mapping zero-based row and column
    ''' indexes to Excel's one-based cells. For example, Rows(0).Item(2) lands in cell (1,3), and is
    ''' bold when FirstRowHeadings is set. Nothing in, nothing done.
    ''' </summary>
    Private Sub loadDataIntoExcel(ByRef sheetData As IExcelSheet)
        If sheetData IsNot Nothing Then
            Dim wsDoc As Microsoft.Office.Interop.Excel.Worksheet = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Add

            wsDoc.Visible = Microsoft.Office.Interop.Excel.XlSheetVisibility.xlSheetHidden

            ' Rows may have different lengths; each row writes only as many cells as it holds.
            For r As Integer = 0 To sheetData.Rows.Count - 1
                Dim row As Generic.List(Of String) = sheetData.Rows.Item(r)
                For c As Integer = 0 To row.Count - 1
                    wsDoc.Cells(r + 1, c + 1).Value = row.Item(c)
                    If r = 0 And sheetData.FirstRowHeadings Then
                        wsDoc.Cells(r + 1, c + 1).Font.Bold = True
                    End If
                Next
            Next
            ' After the copy, the first worksheet named "oACC" in the active workbook is renamed
            ' "ACC"; if none exists, names are left as they are.
            For Each ws As Microsoft.Office.Interop.Excel.Worksheet In Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets
                If ws.Name = "oACC" Then
                    ws.Name = "ACC"
                    Exit For
                End If
            Next

        End If
    End Sub
    ''' <summary>
    ''' Loading the sheet comes before afterDataLoad, so the RDA data load starts only once the
    ''' hidden sheet holds the rows.
    ''' </summary>
    Private Sub bridge_GetDataComplete(ByVal SheetData As IExcelSheet)
        Try
            loadDataIntoExcel(SheetData)
            afterDataLoad()
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same background start as TriggerDataLoad: it returns at once, and errors raised on the new
    ''' thread are not caught here.
    ''' </summary>
    Private Sub afterDataLoad()

        Try
            'Initalize RDAIPCClient to RDA Add-in
            Dim showRDAAddInTaskPane As Threading.ThreadStart
            showRDAAddInTaskPane = New Threading.ThreadStart(AddressOf New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient().StartRDAddInDataLoad)
            Dim thrshowRDAAddInTaskPane As New Threading.Thread(showRDAAddInTaskPane)
            thrshowRDAAddInTaskPane.IsBackground = True
            thrshowRDAAddInTaskPane.Start()

        Catch exVSTO As Exception
            'Nothing to do here
        End Try
    End Sub
#End Region

#Region "COnnect Flow Test"
    Private Sub btnConnectTest_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnConnectTest.Click
        Try
            ' Asks every loaded bridge to connect; each one answers through ConnectComplete.
            For Each objBridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
                objBridge.ExcelEvents.Connect()
            Next
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Errors in enabling the buttons are reported through AppErrorHandler.
    ''' </summary>
    Private Sub bridge_ConnectComplete(ByVal Authorized As Boolean)
        Try
            connectComplete(Authorized)
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only an authorized result enables the three test buttons; an unauthorized one leaves them as
    ''' they were rather than disabling them.
    ''' </summary>
    Private Sub connectComplete(ByVal Authorized As Boolean)
        If Authorized Then
            btnGetData.Enabled = True
            btnGetDocumentTest.Enabled = True
            btnSaveDocumentTest.Enabled = True

        End If
    End Sub
#End Region

#Region "Get Document Flow Test"
    Private Sub btnGetDocumentTest_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnGetDocumentTest.Click
        Try
            ' Starts empty and is passed to each bridge; the path that is opened comes back
            ' through GetDocumentComplete.
            Dim DocumentPath As String = ""
            For Each objBridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
                ' A bridge that returns eAbort from BeforeGetDocument is skipped; the others are
                ' still asked.
                If objBridge.ExcelEvents.BeforeGetDocument() <> ExcelContinuationAction.eAbort Then objBridge.ExcelEvents.GetDocument(DocumentPath)
            Next
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    Private Sub bridge_GetDocumentComplete(ByVal DocumentPath As String)
        Try
            ' The path comes from the bridge's completion event, not from the click handler.
            loadDocumentIntoExcel(DocumentPath)
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A path that does not exist, including an empty one, is ignored without a message.
    ''' </summary>
    Private Sub loadDocumentIntoExcel(ByVal Path As String)
        If IO.File.Exists(Path) Then
            Globals.ThisAddIn.Application.Workbooks.Open(Path)
        End If
    End Sub

#End Region
#Region "Save Document Flow Test"
    Private Sub btnSaveDocumentTest_Click(ByVal sender As System.Object, ByVal e As RibbonControlEventArgs) Handles btnSaveDocumentTest.Click
        Try
            For Each objBridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
                ' Each bridge that does not abort receives the workbook that is active at the time
                ' of the click.
                If objBridge.ExcelEvents.BeforeSaveDocument() <> ExcelContinuationAction.eAbort Then objBridge.ExcelEvents.SaveDocument(Globals.ThisAddIn.Application.ActiveWorkbook)
            Next
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub bridge_SaveDocumentComplete()
        Try
            ' Errors while marking the workbook saved are reported through AppErrorHandler.
            saveDocumentComplete()
        Catch ex As Exception
            Call AppErrorHandler(ex.Message)
        End Try
    End Sub

    Private Sub saveDocumentComplete()
        ' The bridge holds the document now, so Excel has no changes left to ask about.
        Globals.ThisAddIn.Application.ActiveWorkbook.Saved = True
    End Sub
#End Region


#End Region

End Class
