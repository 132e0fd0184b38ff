' Builds the form's ribbon with the Xtreme CommandBars library in one of two layouts, a
' report-manager layout and a connector layout, each with a File system button, Home, Tools and
' Help tabs, and keyboard shortcuts. Every button, popup and group is identified only by a numeric
' id, and each key binding fires one of those ids, so command handling must dispatch on the same
' numbers. The two layouts share the File menu ids, the Help ids 3035 to 3039 and Exit 57665, but
' use separate ranges for their other commands (3000s against 4000s). Captions are passed as
' English defaults, and each builder ends with a translation pass. CreateBackstageView reads the
' active menu bar as a RibbonBar, so a ribbon must already exist when it runs.
Imports System.IO
Imports System.Windows.Forms.Design
Imports VB = Microsoft.VisualBasic
Imports XtremeCommandBars
Imports BrabeTec.pltaskA

Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility
Imports Telerik.WinControls.UI
Imports System.Linq
Imports Telerik.WinControls
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' File system button of whichever ribbon was built last; both builders assign it.
    ''' </summary>
    Private ControlFile As XtremeCommandBars.CommandBarPopup
    ''' <summary>
    ''' Run All Reports popup in the report-manager layout, kept so its two sub-buttons (3040, 3041)
    ''' can be attached to its command bar.
    ''' </summary>
    Private ControlRunAllReports As XtremeCommandBars.CommandBarPopup
    ''' <summary>
    ''' Tenant Cache popup of the report-manager layout, holding View (3042) and Clear (3043).
    ''' </summary>
    Private ControlTenantCache As XtremeCommandBars.CommandBarPopup
    ''' <summary>
    ''' Tenant Cache popup of the connector layout, with its own sub-ids 4040 and 4041, so handlers
    ''' can tell which layout raised the command.
    ''' </summary>
    Private ControlTenantCache_CON As XtremeCommandBars.CommandBarPopup
    ''' <summary>
    ''' Log File popup of the connector layout, holding Open (4042) and Delete (4043).
    ''' </summary>
    Private ControlLogFile_CON As XtremeCommandBars.CommandBarPopup
    ''' <summary>
    ''' Backstage page instance, created only when it is still Nothing at the time
    ''' CreateBackstageView runs.
    ''' </summary>
    Private frmBackStageView As pageBackstage

    ''' <summary>
    ''' Builds the report-manager ribbon. Any runtime error jumps to ERRH, which reports it under
    ''' this procedure's name; controls added before the failure stay on the ribbon.
    ''' </summary>
    Private Sub CreateReportManagerMenu()
        On Error GoTo ERRH
        Dim ribbon As XtremeCommandBars.RibbonBar = CommandBars.AddRibbonBar("The Ribbon")

        ' Stretched docking plus the disabled quick-access and customization settings stop the
        ' user from rearranging or extending the ribbon.
        ribbon.EnableDocking(XTPToolBarFlags.xtpFlagStretched)
        ribbon.ControlQuickAccess.Visible = False
        ribbon.Customizable = False
        ribbon.AllowQuickAccessCustomization = False
        ribbon.AllowQuickAccessDuplicates = False
        ribbon.ShowQuickAccess = False

        ' The system button's command bar becomes the File drop-down; its five commands are added
        ' in display order.
        ControlFile = ribbon.AddSystemButton()
        ControlFile.IconId = 1200
        ControlFile.Caption = TranslateCommandBarTab("ID_FILE_TAB", "&File")
        ControlFile.Style = XtremeCommandBars.XTPButtonStyle.xtpButtonCaption
        With ControlFile.CommandBar.Controls
            .Add(XTPControlType.xtpControlButton, 4008, "Backup Metadata and Templates")
            .Add(XTPControlType.xtpControlButton, 4009, "Change Metadata Repository")
            .Add(XTPControlType.xtpControlButton, 4010, "Compact Metadata")
            .Add(XTPControlType.xtpControlButton, 4011, "Configure Internet Connection")
            ' Exit uses id 57665, the same id the backstage view gives its Exit command, so both
            ' routes reach one handler.
            .Add(XTPControlType.xtpControlButton, 57665, "Exit")
            ControlFile.CommandBar.SetIconSize(16, 16)
        End With

        ' Tabs are inserted at indexes 0, 1 and 2, which fixes the order Home, Tools, Help
        ' regardless of insertion timing.
        Dim tabHome As XtremeCommandBars.RibbonTab = ribbon.InsertTab(0, TranslateCommandBarTab("ID_HOME_TAB", "&Home"))
        Dim ribbonGroupActions As XtremeCommandBars.RibbonGroup
        ' The second argument is the group's own id (130 here; 134 to 137 for the later groups),
        ' separate from the button ids inside it.
        ribbonGroupActions = tabHome.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HOMEACTIONS", "Actions"), 130)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3019, "Copy", False, False)
        ' Ctrl+C is bound to 3019, the Copy button's id, so the shortcut and the button run the
        ' same command; Paste, Rename, Refresh and Run follow the same pattern.
        CommandBars.KeyBindings.Add(FCONTROL, VK_C, 3019)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3020, "Move To", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3021, "Paste", False, False)
        CommandBars.KeyBindings.Add(FCONTROL, VK_V, 3021)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3022, "Add Folder", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3023, "Add Report", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3024, "Rename", False, False)
        CommandBars.KeyBindings.Add(0, VK_F2, 3024)
        ' F12 fires 4050, an id with no visible control in this layout, so that command is
        ' reachable only from the keyboard.
        CommandBars.KeyBindings.Add(0, VK_F12, 4050)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3025, "Delete", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 3026, "Refresh", False, False)
        CommandBars.KeyBindings.Add(0, VK_F5, 3026)

        Dim ribbonGroupReport As XtremeCommandBars.RibbonGroup
        ribbonGroupReport = tabHome.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HOMEREPORT", "Report"), 134)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3027, "Run", False, False)
        CommandBars.KeyBindings.Add(FCONTROL, VK_R, 3027)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3028, "Design", False, False)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3029, "Save Excel Template", False, False)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3030, "Create Shortcut", False, False)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3031, "Lock/Unlock", False, False)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3032, "Run Sample", False, False)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3033, "Check/Test", False, False)
        ribbonGroupReport.Add(XTPControlType.xtpControlButton, 3034, "History", False, False)

        ' Ctrl+O fires 3000, which likewise has no button on this ribbon.
        CommandBars.KeyBindings.Add(FCONTROL, VK_O, 3000)

        Dim tabTools As XtremeCommandBars.RibbonTab = ribbon.InsertTab(1, TranslateCommandBarTab("ID_TOOLS_TAB", "&Tools"))

        Dim ribbonGroupToolsReport As XtremeCommandBars.RibbonGroup
        ribbonGroupToolsReport = tabTools.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_TOOLSREPORT", "Report"), 135)
        ' These captions come from GResourceManager.Item with the last argument as the fallback
        ' text, unlike the literal captions around them.
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3006, GResourceManager.Item("GROUP_FUNC", "Import Report", "Import Report"), False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3007, GResourceManager.Item("REPORT_FUNC", "Export Report", "Export Report"), False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3008, "Output Mode", False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3010, "Toggle Hidden Reports", False, False)
        ' Scheduler Command (3009) is added after Toggle Hidden Reports (3010); the ribbon shows
        ' controls in Add order, not id order.
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3009, GResourceManager.Item("REPORT_FUNC", "Scheduler Command", "Scheduler Command"), False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3011, "Bulk Import/Update", False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3012, "Additional Reports", False, False)
        ' Adding an xtpControlPopup returns the popup, whose CommandBar receives the sub-buttons
        ' below.
        ControlRunAllReports = ribbonGroupToolsReport.Add(XTPControlType.xtpControlPopup, 3013, "Run All Reports", False, False)
        ControlRunAllReports.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 3040, "Abort If No Data", False, False)
        ControlRunAllReports.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 3041, "Continue If No Data", False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3014, "Clean Pivot Fields", False, False)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 3015, "Clear Report History", False, False)

        Dim ribbonGroupToolsSystem As XtremeCommandBars.RibbonGroup
        ribbonGroupToolsSystem = tabTools.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_TOOLSSYSTEM", "System"), 136)
        ribbonGroupToolsSystem.Add(XTPControlType.xtpControlButton, 3016, "System Variables", False, False)
        ' Tenant Cache is a popup; its two actions live only in its sub-menu.
        ControlTenantCache = ribbonGroupToolsSystem.Add(XTPControlType.xtpControlPopup, 3017, "Tenant Cache", False, False)
        ControlTenantCache.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 3042, "View Tenant Cache", False, False)
        ControlTenantCache.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 3043, "Clear Tenant Cache", False, False)
        ribbonGroupToolsSystem.Add(XTPControlType.xtpControlButton, 3018, "Unlock Excel", False, False)

        Dim tabHelp As XtremeCommandBars.RibbonTab = ribbon.InsertTab(2, TranslateCommandBarTab("ID_HELP_TAB", "&Help"))

        Dim ribbonGroupHelp As XtremeCommandBars.RibbonGroup
        ribbonGroupHelp = tabHelp.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HELP", "Help"), 137)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3035, "View Help", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3036, "Website", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3037, "Online Academy", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3038, "Knowledge Base", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3039, "About", False, False)

        ' Runs after every control exists so the translation pass covers them all; moving it
        ' earlier would leave later controls untranslated.
        TranslateAllRMNGCommandBarControls()
        Exit Sub
' Error handler for the whole builder; it is reached only by the On Error jump, because the normal
' path leaves through Exit Sub.
ERRH:
        msgError(" CreateReportManagerMenu", Err, 0, TROUBLE_DESC)
    End Sub

    ''' <summary>
    ''' Replaces the system button's drop-down with a backstage view. It has no error handler, so a
    ''' failure, such as no ribbon being the active menu bar, propagates to the caller.
    ''' </summary>
    Private Sub CreateBackstageView()
        Dim ribbon As XtremeCommandBars.RibbonBar = CType(CommandBars.ActiveMenuBar, XtremeCommandBars.RibbonBar)

        'Create a backstage view and add it to the command bars.
        Dim pView As XtremeCommandBars.RibbonBackstageView = CommandBars.CreateCommandBar("CXTPRibbonBackstageView")
        ' The backstage view becomes the command bar opened by the ribbon's system button.
        ribbon.AddSystemButton.CommandBar = pView
        If (frmBackStageView Is Nothing) Then frmBackStageView = New pageBackstage()

        'File Commands
        pView.AddCommand(4011, TranslateCommandBarTab("ID_FILE_CONFIGUREINTERNETCONNECTION", "Configure Internet Connection"))

        'Metadata Options
        Dim pMetadata As XtremeCommandBars.RibbonBackstageTab = pView.AddTab(1000, TranslateCommandBarTab("ID_FILE_METADATAOPTIONS", "Metadata Options"), My.Forms.pageBackstage.Handle.ToInt32())
        pMetadata.DefaultItem = True    'Make the metadata options page the one selected by default

        'Exit Command
        pView.AddCommand(57665, TranslateCommandBarTab("ID_FILE_EXIT", "Exit"))

    End Sub
    ''' <summary>
    ''' Builds the connector ribbon with the same chrome and File menu as the report manager, but
    ''' with commands in the 4000 range. It has no error handler, so any failure propagates to the
    ''' caller.
    ''' </summary>
    Private Sub CreateConnectorMenu()
        Dim ribbon As XtremeCommandBars.RibbonBar = CommandBars.AddRibbonBar("The Ribbon")

        ribbon.EnableDocking(XTPToolBarFlags.xtpFlagStretched)
        ribbon.ControlQuickAccess.Visible = False
        ribbon.Customizable = False
        ribbon.AllowQuickAccessCustomization = False
        ribbon.AllowQuickAccessDuplicates = False
        ribbon.ShowQuickAccess = False

        ' File menu ids match the report-manager layout, so File commands are handled identically
        ' in both.
        ControlFile = ribbon.AddSystemButton()
        ControlFile.IconId = 1200
        ControlFile.Caption = TranslateCommandBarTab("ID_FILE_TAB", "&File")
        ControlFile.Style = XtremeCommandBars.XTPButtonStyle.xtpButtonCaption
        With ControlFile.CommandBar.Controls
            .Add(XTPControlType.xtpControlButton, 4008, "Backup Metadata and Templates")
            .Add(XTPControlType.xtpControlButton, 4009, "Change Metadata Repository")
            .Add(XTPControlType.xtpControlButton, 4010, "Compact Metadata")
            .Add(XTPControlType.xtpControlButton, 4011, "Configure Internet Connection")
            .Add(XTPControlType.xtpControlButton, 57665, "Exit")
            ControlFile.CommandBar.SetIconSize(16, 16)
        End With

        Dim tabHome As XtremeCommandBars.RibbonTab = ribbon.InsertTab(0, TranslateCommandBarTab("ID_HOME_TAB", "&Home"))
        Dim ribbonGroupActions As XtremeCommandBars.RibbonGroup
        ribbonGroupActions = tabHome.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HOMEACTIONS", "Actions"), 130)
        ' Copy, Paste, Rename and Refresh here use 4012, 4014, 4017 and 4019, and their key
        ' bindings point at these ids instead of the 3000-range ones.
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4012, "Copy", False, False)
        CommandBars.KeyBindings.Add(FCONTROL, VK_C, 4012)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4013, "Move To", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4014, "Paste", False, False)
        CommandBars.KeyBindings.Add(FCONTROL, VK_V, 4014)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4015, "Check/Test", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4016, "Sample Data", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4017, "Rename", False, False)
        CommandBars.KeyBindings.Add(0, VK_F2, 4017)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4018, "Delete", False, False)
        ribbonGroupActions.Add(XTPControlType.xtpControlButton, 4019, "Refresh", False, False)
        CommandBars.KeyBindings.Add(0, VK_F5, 4019)
        ' Ctrl+O fires 4000, with no matching visible control.
        CommandBars.KeyBindings.Add(FCONTROL, VK_O, 4000)

        Dim ribbonGroupExpression As XtremeCommandBars.RibbonGroup
        ' Group ids 4028 to 4032 are taken from the same 4000 range as the buttons.
        ribbonGroupExpression = tabHome.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HOMEEXPRESSION_CON", "Expression"), 4028)
        ribbonGroupExpression.Add(XTPControlType.xtpControlButton, 4020, "Test Lookup", False, False)
        Dim ribbonGroupDataExprContainer As XtremeCommandBars.RibbonGroup
        ribbonGroupDataExprContainer = tabHome.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HOMEDATACONTAINER_CON", "Data Container"), 4029)
        ribbonGroupDataExprContainer.Add(XTPControlType.xtpControlButton, 4021, "Add Expressions", False, False)
        ribbonGroupDataExprContainer.Add(XTPControlType.xtpControlButton, 4022, "Dependencies", False, False)
        ' The doubled ampersand shows one literal "&", because a single one marks the accelerator
        ' letter.
        ribbonGroupDataExprContainer.Add(XTPControlType.xtpControlButton, 4023, "Find && Replace", False, False)
        ribbonGroupDataExprContainer.Add(XTPControlType.xtpControlButton, 4024, "Check/Test All Expressions", False, False)

        Dim ribbonGroupConnection As XtremeCommandBars.RibbonGroup
        ribbonGroupConnection = tabHome.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HOMECONNECTION_CON", "Connection"), 4030)
        ribbonGroupConnection.Add(XTPControlType.xtpControlButton, 4025, "Add Connection", False, False)
        ribbonGroupConnection.Add(XTPControlType.xtpControlButton, 4026, "Add Data Container", False, False)
        ribbonGroupConnection.Add(XTPControlType.xtpControlButton, 4027, "Driver Properties", False, False)
        ' F12 fires 4051 in this layout, against 4050 in the report manager.
        CommandBars.KeyBindings.Add(0, VK_F12, 4051)
        Dim tabTools As XtremeCommandBars.RibbonTab = ribbon.InsertTab(1, TranslateCommandBarTab("ID_TOOLS_TAB", "&Tools"))
        Dim ribbonGroupToolsReport As XtremeCommandBars.RibbonGroup
        ribbonGroupToolsReport = tabTools.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_TOOLSREPORT_CON", "Report"), 4031)
        ribbonGroupToolsReport.Add(XTPControlType.xtpControlButton, 4033, "Import Report", False, False)

        Dim ribbonGroupToolsSystem As XtremeCommandBars.RibbonGroup
        ribbonGroupToolsSystem = tabTools.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_TOOLSSYSTEM_CON", "System"), 4032)
        ribbonGroupToolsSystem.Add(XTPControlType.xtpControlButton, 4034, "Direct Query", False, False)
        ribbonGroupToolsSystem.Add(XTPControlType.xtpControlButton, 4035, "Configure Engine", False, False)
        ribbonGroupToolsSystem.Add(XTPControlType.xtpControlButton, 4036, "System Variables", False, False)
        ' Tenant Cache popup stored in its own field, so it does not overwrite the report-manager
        ' popup reference.
        ControlTenantCache_CON = ribbonGroupToolsSystem.Add(XTPControlType.xtpControlPopup, 4037, "Tenant Cache", False, False)
        ControlTenantCache_CON.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 4040, "View Tenant Cache", False, False)
        ControlTenantCache_CON.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 4041, "Clear Tenant Cache", False, False)
        ' Log File popup with Open and Delete sub-commands.
        ControlLogFile_CON = ribbonGroupToolsSystem.Add(XTPControlType.xtpControlPopup, 4038, "Log File", False, False)
        ControlLogFile_CON.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 4042, "Open", False, False)
        ControlLogFile_CON.CommandBar.Controls.Add(XTPControlType.xtpControlButton, 4043, "Delete", False, False)
        ribbonGroupToolsSystem.Add(XTPControlType.xtpControlButton, 4039, "Update Metabase", False, False)

        Dim tabHelp As XtremeCommandBars.RibbonTab = ribbon.InsertTab(2, TranslateCommandBarTab("ID_HELP_TAB", "&Help"))
        Dim ribbonGroupHelp As XtremeCommandBars.RibbonGroup
        ' The Help group reuses id 137 and button ids 3035 to 3039 from the report-manager layout,
        ' so help handling is shared.
        ribbonGroupHelp = tabHelp.Groups.AddGroup(TranslateCommandBarTab("ID_GROUP_HELP", "Help"), 137)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3035, "View Help", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3036, "Website", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3037, "Online Academy", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3038, "Knowledge Base", False, False)
        ribbonGroupHelp.Add(XTPControlType.xtpControlButton, 3039, "About", False, False)

        ' This layout uses the ADMIN translation pass, where the report manager uses the RMNG one;
        ' it must stay last for the same reason.
        TranslateAllADMINCommandBarControls()
    End Sub

End Class
