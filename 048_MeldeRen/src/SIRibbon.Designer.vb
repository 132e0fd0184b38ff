Partial Class SIRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabSI = Me.Factory.CreateRibbonTab()
        Me.grpWizardSI = Me.Factory.CreateRibbonGroup()
        Me.grpDistributionSI = Me.Factory.CreateRibbonGroup()
        Me.grpSageERPX3SI = Me.Factory.CreateRibbonGroup()
        Me.grpDataSI = Me.Factory.CreateRibbonGroup()
        Me.grpDocumentSI = Me.Factory.CreateRibbonGroup()
        Me.grpOptionsSI = Me.Factory.CreateRibbonGroup()
        Me.grpDevModeSI = Me.Factory.CreateRibbonGroup()
        Me.grpReportToolsSI = Me.Factory.CreateRibbonGroup()
        Me.btnLaunchWizard = Me.Factory.CreateRibbonButton()
        Me.sepOne = Me.Factory.CreateRibbonSeparator()
        Me.btnDataSetup = Me.Factory.CreateRibbonButton()
        Me.btnChangeMonth = Me.Factory.CreateRibbonButton()
        Me.labNotLoaded = Me.Factory.CreateRibbonLabel()
        Me.labDistNotLoaded = Me.Factory.CreateRibbonLabel()
        Me.sepTwo = Me.Factory.CreateRibbonSeparator()
        Me.btnWhatIf = Me.Factory.CreateRibbonButton()
        Me.menuGenerate = Me.Factory.CreateRibbonMenu()
        Me.menuEdit = Me.Factory.CreateRibbonMenu()
        Me.btnClean = Me.Factory.CreateRibbonButton()
        Me.btnMappingTool = Me.Factory.CreateRibbonButton()
        Me.btnReportingTrees = Me.Factory.CreateRibbonButton()
        Me.btnPublishing = Me.Factory.CreateRibbonButton()
        Me.btnSendNow = Me.Factory.CreateRibbonButton()
        Me.btnDistSettings = Me.Factory.CreateRibbonButton()
        Me.btnSetupDistribution = Me.Factory.CreateRibbonButton()
        Me.btnConnect = Me.Factory.CreateRibbonButton()
        Me.btnServerSettings = Me.Factory.CreateRibbonButton()
        Me.btnSettings = Me.Factory.CreateRibbonButton()
        Me.btnRefreshAll = Me.Factory.CreateRibbonButton()
        Me.btnSaveToX3 = Me.Factory.CreateRibbonButton()
        Me.chkShowActionPanel = Me.Factory.CreateRibbonCheckBox()
        Me.dropDownDelete = Me.Factory.CreateRibbonDropDown()
        Me.dropDownInsert = Me.Factory.CreateRibbonDropDown()
        Me.btnNewReport = Me.Factory.CreateRibbonButton()
        Me.btnExistingReport = Me.Factory.CreateRibbonButton()
        Me.btnSageIntelligenceSettings = Me.Factory.CreateRibbonButton()
        Me.menuFinancialReport = Me.Factory.CreateRibbonMenu()
        Me.btnNewLayout = Me.Factory.CreateRibbonButton()
        Me.btnManageLayouts = Me.Factory.CreateRibbonButton()
        Me.btnShowTaskPane = Me.Factory.CreateRibbonButton()
        Me.menuReportTools = Me.Factory.CreateRibbonMenu()
        Me.btnDrillDown = Me.Factory.CreateRibbonButton()
        Me.btnConnectTest = Me.Factory.CreateRibbonButton()
        Me.btnGetData = Me.Factory.CreateRibbonButton()
        Me.btnGetDocumentTest = Me.Factory.CreateRibbonButton()
        Me.btnSaveDocumentTest = Me.Factory.CreateRibbonButton()
        Me.TabSI.SuspendLayout()
        Me.grpDistributionSI.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabSI
        '
        Me.TabSI.ControlId.ControlIdType = Microsoft.Office.Tools.Ribbon.RibbonControlIdType.[Custom]
        Me.TabSI.Groups.Add(Me.grpSageERPX3SI)
        Me.TabSI.Groups.Add(Me.grpDataSI)
        Me.TabSI.Groups.Add(Me.grpDocumentSI)
        Me.TabSI.Groups.Add(Me.grpOptionsSI)
        Me.TabSI.Groups.Add(Me.grpWizardSI)
        Me.TabSI.Groups.Add(Me.grpReportToolsSI)
        Me.TabSI.Groups.Add(Me.grpDistributionSI)
        Me.TabSI.Groups.Add(Me.grpDevModeSI)
        Me.TabSI.Label = modResource.GetResValue("RIBBONDESIGNER_BI_TOOLS", "SI Tools")
        Me.TabSI.Name = "TabSI"
        '
        'grpSageERPX3SI
        '
        Me.grpSageERPX3SI.Items.Add(Me.btnConnect)
        Me.grpSageERPX3SI.Items.Add(Me.btnServerSettings)
        Me.grpSageERPX3SI.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_SAGEERPX3", "  Sage ERP X3  ")
        Me.grpSageERPX3SI.Name = "grpSageERPX3SI"
        '
        'grpDataSI
        '
        Me.grpDataSI.Items.Add(Me.btnSettings)
        Me.grpDataSI.Items.Add(Me.btnRefreshAll)
        Me.grpDataSI.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_DATA", "Data")
        Me.grpDataSI.Name = "grpDataSI"
        '
        'grpDocumentSI
        '
        Me.grpDocumentSI.Items.Add(Me.btnSaveToX3)
        Me.grpDocumentSI.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_DOCUMENT", "   Document   ")
        Me.grpDocumentSI.Name = "grpDocumentSI"
        '
        'grpOptionsSI
        '
        Me.grpOptionsSI.Items.Add(Me.chkShowActionPanel)
        Me.grpOptionsSI.Items.Add(Me.dropDownInsert)
        Me.grpOptionsSI.Items.Add(Me.dropDownDelete)
        Me.grpOptionsSI.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_OPTIONS", "Options")
        Me.grpOptionsSI.Name = "grpOptionsSI"
        '
        'grpDevModeSI
        '
        Me.grpDevModeSI.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_DEVELOPERMODE", "Developer Mode")
        Me.grpDevModeSI.Name = "grpDevModeSI"
        '
        'grpReportToolsSI
        '
        Me.grpReportToolsSI.Items.Add(Me.btnDrillDown)
        Me.grpReportToolsSI.Items.Add(Me.menuReportTools)
        Me.grpReportToolsSI.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_TOOLS", "   Tools   ")
        Me.grpReportToolsSI.Name = "grpReportToolsSI"
        '
        'btnDrillDown
        '
        Me.btnDrillDown.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeRegular
        Me.btnDrillDown.Label = modResource.GetResValue("RIBBONDESIGNER_GROUP_DRILLDOWN", "Drill Down")
        Me.btnDrillDown.Name = "btnDrillDown"
        Me.btnDrillDown.ScreenTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_ADDDRILLDOWNMENUITEMTOCONTEXTMENU_DRILL_DOWN_SCREENTIP", "Drill Down")
        Me.btnDrillDown.SuperTip = ""
        Me.btnDrillDown.Image = My.Resources.icons8_search_32
        Me.btnDrillDown.ShowImage = True
        '
        'btnConnect
        '
        Me.btnConnect.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnConnect.Label = modResource.GetResValueLocal("RIBBONDESIGNER_BUTTON_CONNECT", "Connect")
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.ScreenTip = modResource.GetResValueLocal("RIBBONDESIGNER_BUTTON_CONNECT_SCREENTIP", "Connect")
        Me.btnConnect.Image = My.Resources.connect
        '
        'btnServerSettings
        '
        Me.btnServerSettings.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnServerSettings.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SERVERSETTINGS", "Server settings")
        Me.btnServerSettings.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SERVERSETTINGS_SCREENTIP", "Server settings")
        Me.btnServerSettings.Image = My.Resources.server_settings
        '
        'btnSettings
        '
        Me.btnSettings.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnSettings.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SETTINGS", "Settings")
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SETTINGS_SCREENTIP", "Settings")
        Me.btnSettings.Image = My.Resources.settings
        '
        'btnRefreshAll
        '
        Me.btnRefreshAll.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnRefreshAll.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_REFRESHALL", "Refresh All")
        Me.btnRefreshAll.Name = "btnRefreshAll"
        Me.btnRefreshAll.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_REFRESHALL_SCREENTIP", "Refresh All")
        Me.btnRefreshAll.Image = My.Resources.refresh
        '
        'btnSaveToX3
        '
        Me.btnSaveToX3.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnSaveToX3.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SAVETOX3", "Save to X3")
        Me.btnSaveToX3.Name = "btnSaveToX3"
        Me.btnSaveToX3.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SAVETOX3_SCREENTIP", "Save to X3")
        Me.btnSaveToX3.Image = My.Resources.save
        '
        'chkShowActionPanel
        '
        Me.chkShowActionPanel.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SHOWACTIONPANEL", "Show action panel")
        Me.chkShowActionPanel.Name = "chkShowActionPanel"
        Me.chkShowActionPanel.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SHOWACTIONPANEL", "Show action panel")
        Me.chkShowActionPanel.Checked = True
        '
        'dropDownInsert
        '
        Me.dropDownInsert.Label = modResource.GetResValue("RIBBONDESIGNER_FIELD_ONTABLEGROW", "On table grow")
        Me.dropDownInsert.ShowItemLabel = True
        '
        'dropDownDelete
        '
        Me.dropDownDelete.Label = modResource.GetResValue("RIBBONDESIGNER_FIELD_ONTABLESHRINK", "On table shrink")
        Me.dropDownDelete.ShowLabel = True
        '
        'btnNewReport
        '
        Me.btnNewReport.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnNewReport.Label = modResource.GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_NEWREPORT", "New Report")
        Me.btnNewReport.Name = "btnNewReport"
        Me.btnNewReport.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_NEWREPORT_SCREENTIP", "New Report")
        Me.btnNewReport.Image = My.Resources.financial_report
        '
        'btnExistingReport
        '
        Me.btnExistingReport.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnExistingReport.Label = modResource.GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_EXISTINGREPORT", "Existing Report")
        Me.btnExistingReport.Name = "btnExistingReport"
        Me.btnExistingReport.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_EXISTINGREPORT_SCREENTIP", "Existing Report")
        Me.btnExistingReport.Image = My.Resources.financial_report
        Me.btnExistingReport.ShowImage = True
        '
        'btnNewLayout
        '
        Me.btnNewLayout.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnNewLayout.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_NEWLAYOUT", "New Layout")
        Me.btnNewLayout.Name = "btnNewLayout"
        Me.btnNewLayout.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_NEWLAYOUT_SCREENTIP", "New Layout")
        Me.btnNewLayout.Image = My.Resources.new_layout
        Me.btnNewLayout.ShowImage = True
        '
        'btnManageLayouts
        '
        Me.btnManageLayouts.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnManageLayouts.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_MANAGELAYOUTS", "Manage Layouts")
        Me.btnManageLayouts.Name = "btnManageLayouts"
        Me.btnManageLayouts.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_MANAGELAYOUTS_SCREENTIP", "Manage Layouts")
        Me.btnManageLayouts.Image = My.Resources.manage_layouts
        Me.btnManageLayouts.ShowImage = True
        '
        'btnShowTaskPane
        '
        Me.btnShowTaskPane.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnShowTaskPane.Label = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SHOWTASKPANE", "Show Task Pane")
        Me.btnShowTaskPane.Name = "btnShowTaskPane"
        Me.btnShowTaskPane.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_BUTTON_SHOWTASKPANE_SCREENTIP", "Show Task Pane")
        Me.btnShowTaskPane.Image = My.Resources.task_panel
        Me.btnShowTaskPane.ShowImage = True
        '
        'menuFinancialReport
        '
        Me.menuFinancialReport.Label = modResource.GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT", "Financial Report")
        Me.menuFinancialReport.Name = "menuFinancialReport"
        Me.menuFinancialReport.Dynamic = True
        Me.menuFinancialReport.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_MENU_FINANCIALREPORT_SCREENTIP", "Financial Report")
        Me.menuFinancialReport.Image = My.Resources.financial_report
        Me.menuFinancialReport.ShowImage = True
        Me.menuFinancialReport.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        '
        'menuReportTools
        '
        Me.menuReportTools.Label = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_MORETOOLSMENUITEMTOCONTEXTMENU_DRILL_DOWN_SCREENTIP", "More")
        Me.menuReportTools.Name = "menuReportTools"
        Me.menuReportTools.Dynamic = True
        Me.menuReportTools.ScreenTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_MORETOOLSMENUITEMTOCONTEXTMENU_DRILL_DOWN_SCREENTIP", "More")
        Me.menuReportTools.SuperTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_MORETOOLSMENUITEMTOCONTEXTMENU_DRILL_DOWN_SUPERTIP", "More Tools")
        Me.menuReportTools.Image = My.Resources.icons8_list_32_concise
        Me.menuReportTools.ShowImage = True
        '
        'grpDistributionSI
        '
        Me.grpDistributionSI.Items.Add(Me.btnSendNow)
        Me.grpDistributionSI.Items.Add(Me.btnSetupDistribution)
        Me.grpDistributionSI.Items.Add(Me.btnPublishing)
        Me.grpDistributionSI.Items.Add(Me.btnDistSettings)
        Me.grpDistributionSI.Items.Add(Me.labDistNotLoaded)
        Me.grpDistributionSI.Label = modResource.GetResValue("RIBBONDESIGNER_DISTRIBUTION", "Distribution")
        Me.grpDistributionSI.Name = "grpDistributionSI"
        Me.grpDistributionSI.Visible = False
        '
        'btnSendNow
        '
        Me.btnSendNow.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnSendNow.Label = modResource.GetResValue("RIBBONDESIGNER_SEND_NOW", "   Send        Now     ")
        Me.btnSendNow.Name = "btnSendNow"
        Me.btnSendNow.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_SEND_NOW_TIP", "Send Now")
        Me.btnSendNow.SuperTip = modResource.GetResValue("RIBBONDESIGNER_DISTRIBUTES_ANY_WORKSHEETS", "Distributes any worksheets in the current workbook that have been selected for distribution.")
        Me.btnSendNow.Image = My.Resources.send_now
        Me.btnSendNow.ShowImage = True
        '
        'btnPublishing
        '
        Me.btnPublishing.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnPublishing.Label = modResource.GetResValue("RIBBONDESIGNER_MANAGE_INSTRUCTIONS", "Manage Instructions")
        Me.btnPublishing.Name = "btnPublishing"
        Me.btnPublishing.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_MANAGE_DISTRIBUTION_INSTRUCTIONS", "Manage Distribution Instructions")
        Me.btnPublishing.SuperTip = modResource.GetResValue("RIBBONDESIGNER_CREATE_NEW_AND_MANAGE_EXISTING_DISTRIBUTION_INSTUCTIONS", "Create new and manage existing Distribution Instructions.")
        Me.btnPublishing.Image = My.Resources.manage_instructions
        Me.btnPublishing.ShowImage = True
        '
        'btnSetupDistribution
        '
        Me.btnSetupDistribution.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnSetupDistribution.Label = modResource.GetResValue("RIBBONDESIGNER_SELECT_INSTRUCTIONS", "Select Instructions")
        Me.btnSetupDistribution.Name = "btnSetupDistribution"
        Me.btnSetupDistribution.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_SELECT_DISTRIBUTION_INSTRUCTIONS", "Select Distribution Instructions")
        Me.btnSetupDistribution.SuperTip = modResource.GetResValue("RIBBONDESIGNER_SELECT_WHICH_DISTRIBUTION_INSTRUCTIONS", "Select which Distribution Instruction(s) must be used and specify which worksheets within the current workbook " &
                                                                                       "must be sent via each Distribution Instruction.")
        Me.btnSetupDistribution.Image = My.Resources.select_instructions
        Me.btnSetupDistribution.ShowImage = True
        '
        'btnDistSettings
        '
        Me.btnDistSettings.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnDistSettings.Label = modResource.GetResValue("RIBBONDESIGNER_DISTRIBUTION_SETTINGS", "Distribution Settings")
        Me.btnDistSettings.Name = "btnDistSettings"
        Me.btnDistSettings.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_DISTRIBUTION_SETTINGS_TIP", "Distribution Settings")
        Me.btnDistSettings.SuperTip = modResource.GetResValue("RIBBONDESIGNER_CONFIGURE_SETTINGS", "Configure settings for email distribution.")
        Me.btnDistSettings.Image = My.Resources.distribution_settings
        Me.btnDistSettings.ShowImage = True
        '
        'labDistNotLoaded
        '
        Me.labDistNotLoaded.Label = modResource.GetResValue("RIBBONDESIGNER_NO_BI_REPORT_LOADED1", "  No BI Report Loaded  ")
        Me.labDistNotLoaded.Name = "labDistNotLoaded"
        '
        'btnConnectTest
        '
        Me.btnConnectTest.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnConnectTest.Label = modResource.GetResValue("RIBBONDESIGNER_EOM_CONNECT", "Connect")
        Me.btnConnectTest.Name = "btnConnectTest"
        Me.btnConnectTest.Image = My.Resources.PlaceHolderIcon
        Me.btnConnectTest.ShowImage = True
        '
        'btnGetData
        '
        Me.btnGetData.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnGetData.Label = modResource.GetResValue("RIBBONDESIGNER_EOM_GETDATA", "Get Data")
        Me.btnGetData.Name = "btnGetData"
        Me.btnGetData.Image = My.Resources.PlaceHolderIcon
        Me.btnGetData.ShowImage = True
        '
        'btnGetDocumentTest
        '
        Me.btnGetDocumentTest.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnGetDocumentTest.Label = modResource.GetResValue("RIBBONDESIGNER_EOM_GETDOCUMENT", "Get Document")
        Me.btnGetDocumentTest.Name = "btnGetDocumentTest"
        Me.btnGetDocumentTest.Image = My.Resources.PlaceHolderIcon
        Me.btnGetDocumentTest.ShowImage = True
        '
        'btnSaveDocumentTest
        '
        Me.btnSaveDocumentTest.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnSaveDocumentTest.Label = modResource.GetResValue("RIBBONDESIGNER_EOM_SAVEDOCUMENT", "Save Document")
        Me.btnSaveDocumentTest.Name = "btnSaveDocumentTest"
        Me.btnSaveDocumentTest.Image = My.Resources.PlaceHolderIcon
        Me.btnSaveDocumentTest.ShowImage = True
        '
        'grpDevModeSI items
        '
        Me.grpDevModeSI.Items.Add(Me.btnConnectTest)
        Me.grpDevModeSI.Items.Add(Me.btnGetDocumentTest)
        Me.grpDevModeSI.Items.Add(Me.btnGetData)
        Me.grpDevModeSI.Items.Add(Me.btnSaveDocumentTest)
        '
        'grpWizardSI
        '
        Me.grpWizardSI.Items.Add(Me.menuFinancialReport)
        Me.grpWizardSI.Items.Add(Me.btnNewLayout)
        Me.grpWizardSI.Items.Add(Me.btnLaunchWizard)
        Me.grpWizardSI.Items.Add(Me.btnDataSetup)
        Me.grpWizardSI.Items.Add(Me.btnChangeMonth)
        Me.grpWizardSI.Items.Add(Me.btnWhatIf)
        Me.grpWizardSI.Items.Add(Me.btnMappingTool)
        Me.grpWizardSI.Items.Add(Me.btnReportingTrees)
        Me.grpWizardSI.Items.Add(Me.labNotLoaded)
        Me.grpWizardSI.Items.Add(Me.menuGenerate)
        Me.grpWizardSI.Items.Add(Me.menuEdit)
        Me.grpWizardSI.Items.Add(Me.btnManageLayouts)
        Me.grpWizardSI.Items.Add(Me.btnShowTaskPane)
        Me.grpWizardSI.Label = "     " & modResource.GetResValue("RIBBONDESIGNER_BI_REPORTS", "BI Reports") & "     "
        Me.grpWizardSI.Name = "grpWizardSI"
        '
        'btnLaunchWizard
        '
        Me.btnLaunchWizard.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnLaunchWizard.Label = modResource.GetResValue("RIBBONDESIGNER_LAUNCH", "Launch")
        Me.btnLaunchWizard.Name = "btnLaunchWizard"
        Me.btnLaunchWizard.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_LAUNCH_REPORT_GENERATOR", "Launch Report Generator")
        Me.btnLaunchWizard.SuperTip = modResource.GetResValue("RIBBONDESIGNER_LAUNCH_REPORT_DESIGNER", "Launch the Report Designer to create new report layouts or edit, copy and delete existing report layouts.")
        Me.btnLaunchWizard.Image = My.Resources.connect
        Me.btnLaunchWizard.ShowImage = True
        '
        'sepOne
        '
        Me.sepOne.Name = "sepOne"
        '
        'btnDataSetup
        '
        Me.btnDataSetup.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnDataSetup.Label = modResource.GetResValue("RIBBONDESIGNER_REFRESH_DATA", "Refresh Data")
        Me.btnDataSetup.Name = "btnDataSetup"
        Me.btnDataSetup.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_REFRESH_DATA_TIP", "Refresh Data")
        Me.btnDataSetup.SuperTip = modResource.GetResValue("RIBBONDESIGNER_REFRESH_REPORT_DATA", "Refresh report data from data source.")
        Me.btnDataSetup.Image = My.Resources.refresh_data1
        Me.btnDataSetup.ShowImage = True
        '
        'btnChangeMonth
        '
        Me.btnChangeMonth.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnChangeMonth.Label = modResource.GetResValue("RIBBONDESIGNER_CHANGE_MONTH", "Change Month")
        Me.btnChangeMonth.Name = "btnChangeMonth"
        Me.btnChangeMonth.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_CHANGE_MONTH_TIP", "Change Month")
        Me.btnChangeMonth.Image = My.Resources.calendar
        Me.btnChangeMonth.ShowImage = True
        '
        'labNotLoaded
        '
        Me.labNotLoaded.Label = modResource.GetResValue("RIBBONDESIGNER_NO_BI_REPORT_LOADED2", "No BI Report Loaded")
        Me.labNotLoaded.Name = "labNotLoaded"
        '
        'sepTwo
        '
        Me.sepTwo.Name = "sepTwo"
        '
        'btnWhatIf
        '
        Me.btnWhatIf.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnWhatIf.Label = modResource.GetResValue("RIBBONDESIGNER_WHAT_IF_ANALYZER", "What If Analyzer")
        Me.btnWhatIf.Name = "btnWhatIf"
        Me.btnWhatIf.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_WHAT_IF_ANALYZER_TIP", "What If Analyzer")
        Me.btnWhatIf.SuperTip = modResource.GetResValue("RIBBONDESIGNER_DYNAMICALLY_CHANGE_FIGURES", "Dynamically change figures in your generated layouts and thus assist you when forecasting/" & Global.Microsoft.VisualBasic.ChrW(32) & "budgeting or creating projections.")
        Me.btnWhatIf.Image = My.Resources.what_if1
        Me.btnWhatIf.ShowImage = True
        '
        'btnMappingTool
        '
        Me.btnMappingTool.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnMappingTool.Label = modResource.GetResValue("RIBBONDESIGNER_MAPPING_TOOL", "Mapping Tool")
        Me.btnMappingTool.Name = "btnMappingTool"
        Me.btnMappingTool.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_MAPPING_TOOL_TIP", "Mapping Tool")
        Me.btnMappingTool.SuperTip = modResource.GetResValue("RIBBONDESIGNER_MAP_SOURCE_SYSTEM_CATEGORIES", "Map source system categories to reporting groups.")
        Me.btnMappingTool.Image = My.Resources.mapping_tool
        Me.btnMappingTool.ShowImage = True
        '
        'btnReportingTrees
        '
        Me.btnReportingTrees.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.btnReportingTrees.Label = modResource.GetResValue("RIBBONDESIGNER_REPORTING_TREES", "Reporting Trees")
        Me.btnReportingTrees.Name = "btnReportingTrees"
        Me.btnReportingTrees.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_REPORTING_TREES_TIP", "Reporting Trees")
        Me.btnReportingTrees.SuperTip = modResource.GetResValue("RIBBONDESIGNER_CREATE_NEW_AND_MANAGE_EXISTING_REPORTING_TREES", "Create new and manage existing Reporting Trees for organizational reporting.")
        Me.btnReportingTrees.Image = My.Resources.reporting_tree
        Me.btnReportingTrees.ShowImage = True
        '
        'menuGenerate
        '
        Me.menuGenerate.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.menuGenerate.Label = modResource.GetResValue("RIBBONDESIGNER_QUICK_GENERATE", "Quick Generate")
        Me.menuGenerate.Name = "menuGenerate"
        Me.menuGenerate.Dynamic = True
        Me.menuGenerate.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_GENERATE_A_SAVED_LAYOUT", "Generate a Saved Layout")
        Me.menuGenerate.SuperTip = modResource.GetResValue("RIBBONDESIGNER_IMMEDIATELY_GENERATE_EXISTING_REPORT", "Immediately generate an existing report layout.")
        Me.menuGenerate.Image = My.Resources.quick_generate
        Me.menuGenerate.ShowImage = True
        '
        'menuEdit
        '
        Me.menuEdit.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.menuEdit.Label = modResource.GetResValue("RIBBONDESIGNER_QUICK_EDIT", "Quick" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "    Edit   ")
        Me.menuEdit.Name = "menuEdit"
        Me.menuEdit.Dynamic = True
        Me.menuEdit.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_EDIT_A_SAVED_LAYOUT", "Edit a Saved Layout")
        Me.menuEdit.SuperTip = modResource.GetResValue("RIBBONDESIGNER_EDIT_AN_EXISTING_REPORT_LAYOUT", "Edit an existing report layout.")
        Me.menuEdit.Image = My.Resources.edit
        Me.menuEdit.ShowImage = True
        '
        'btnClean
        '
        Me.btnClean.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeRegular
        Me.btnClean.Label = modResource.GetResValue("RIBBONDESIGNER_CLEAN", "Clean")
        Me.btnClean.Name = "btnClean"
        Me.btnClean.ScreenTip = modResource.GetResValue("RIBBONDESIGNER_CLEAN_UP_RESOURCES", "Clean Up Resources")
        Me.btnClean.Visible = False
        '
        'SIRibbon
        '
        Me.Name = "SIRibbon"
        Me.RibbonType = "Microsoft.Excel.Workbook"
        Me.Tabs.Add(Me.TabSI)
        Me.TabSI.ResumeLayout(False)
        Me.TabSI.PerformLayout()
        Me.grpDistributionSI.ResumeLayout(False)
        Me.grpDistributionSI.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TabSI As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents grpWizardSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpDistributionSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpSageERPX3SI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpDataSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpDocumentSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpOptionsSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpDevModeSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents grpReportToolsSI As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents btnLaunchWizard As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSendNow As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnDistSettings As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents sepOne As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents btnDataSetup As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnChangeMonth As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents sepTwo As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents btnWhatIf As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents menuGenerate As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents menuEdit As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents labNotLoaded As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents labDistNotLoaded As Microsoft.Office.Tools.Ribbon.RibbonLabel
    Friend WithEvents btnClean As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnMappingTool As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnReportingTrees As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnPublishing As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSetupDistribution As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnConnect As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnServerSettings As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSettings As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnRefreshAll As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSaveToX3 As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents chkShowActionPanel As Microsoft.Office.Tools.Ribbon.RibbonCheckBox
    Friend WithEvents dropDownInsert As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents dropDownDelete As Microsoft.Office.Tools.Ribbon.RibbonDropDown
    Friend WithEvents btnNewReport As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnExistingReport As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSageIntelligenceSettings As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents menuFinancialReport As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents btnNewLayout As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnManageLayouts As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnShowTaskPane As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents menuReportTools As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents btnDrillDown As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnConnectTest As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnGetData As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnGetDocumentTest As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents btnSaveDocumentTest As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
