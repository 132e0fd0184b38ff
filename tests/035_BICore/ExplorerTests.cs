using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using BICore;
using FENVELIN.Tests;
using Xunit;

// The repository explorer as Main opens it after its licence and log-on checks: a root object,
// the factory's browser window, and the explorer's own menu handlers on the focused row.
public class ExplorerTests
{
    // Session values modMain.Main sets before it loads the integration (the literal defaults of
    // its settings block), and those its branches set from the licence, branding and version
    // checks, here as for an unlicensed, unbranded run.
    const string MainDefaults = "SolutionID=33;AppInitialised=False;LicenseLevel=-1;IntegratedRepsOnly=False;TranslateToLang=;SQLSVD=0;SQLCESVD=0;RaltazaFreeLicenseMode=0;IsRaltaza55=False;IsRaltaza55TestPerformed=False;RALTAZA_LICENSE_FOLDER=;ConnSVDConfig=;AbsolutePathing=0;AutoConnectAvailable=0;SchedulerFeatureAvailable=False;AutoMigrateMovedInstall=0;MetaDataSetPerCompanyEvolution=False;UseDynamicSVDConn=False;AutoUpgradeMetaBase=1;EvoAutoUpgradeOff=0;BypassTrial=0;TrialWarned=1;ProcessMonitorOff=0;ShowExecTimings=0;ProfileExec=0;ProfileProductName=;ProfileReportName=;CurrMetaDataName=;@WORKINGSET_ETL@=False;@WORKINGSET_USE_PRIOR_DB@=False;RequestID=;LastConn=;DisableVIPContainerUpdates=False;DisableFormsToTaskBar=False;AllowEvoOLAP=False;GenerateContainerTransforms=False;ROW_MASK_FILTER=;@TENANT_ID@=;@TENANT_CODE@=;@REPOSCODE@=;@PSWDAUTOGET@=0;@DBSERVER@=;@DBCATALOG@=;@DBUSER@=;@DBPASSWORD@=;@CUBEPATH@=;@REPOSPATH@=;@REPOSFILE@=;DisableSQLParse=False;AllowObjectTenanting=False;BrandingEnabled=False;RenderScreen=False;IsSecurityOn=False;CreateVIPDSNEveryTime=1;@LAUNCH_PASSWORD@=;@USER_ACCESS_LEVEL_ID@=0;@SECURITY_MODEL_ID@=0;@LOGON_USER@=;@LOGON_PASSWORD@=;AutoChooseUserPassThroughs=;IsOLAPOn=False;IsETLOn=False;IsSAASOn=False;SQLDebugReadOnly=False;DataOutViaQueryTable=False;RenderActiveCell=False;OutputRangeName=;OutputBookName=;SQLConnectTimeoutGlobal=30;SQLLookupTimeout=30;SampleLimit=50;VIPConfigFields=;VIPConfigFieldsExtra=;ShowOptionalPostRunProperty=False;EvoAccountingRegistered=False;EvoPayrollRegistered=False;EvoOLAPRegistered=False;EvoInTrial=False;RequestServerRegistered=False;HistoryLogging=1;InstancesOption=1;AuditOption=1;LastActiveConnectionUsesPVSAutoConnect=False;LastActiveConnectionID=-1;UseRemotePervasiveServer=False;ManualPervasiveConfig=0;PastelServerID=;IsPastelAuditSolutionEnabled=False;AllowEvolutionDirectLaunch=0;AllowEXEDirectLaunch=0;ShowHiddenReports=0;ShowReportCode=0;ShowSystemCode=0;ShowModuleCode=1;ShowContainerModuleCode=0;ShowContainerCode=0;ShowAutoConnectServer=0;SkipAutoBulkImport=0;ShowAutoConnectCatalog=0;ShowAutoConnectUser=0;SQLQueryFile=;IgnoreDerivedFieldErrors=False;XMLRecordsetFormat=0;ExternalDataFile=;@TENANT_CONSOLIDATION@=;@DBTYPE@=-1;LaunchPopupURLOpen=;DisablePopupMessages=0;UseCacheForMYOB=True;ShowAutoConnectPassword=0;EnableScriptMods=False;ReplaceWhat=;ReplaceWith=;IncrementVersionOnExport=False;RequireSystemType=False;RequirereportFunctionalType=False;RequireTargetConnectionSpecifier=False;RequireTargetFolderSpecifier=False;CreateTextFileForVersionControl=False;ETL_APPLY_SQL_TRANSLATE=0;CHECKWAGEEASYDOMAIN=0;@LANGCODE@=en;PastelRepsOnly=False;ExplorerColor=16777215;ThemeColor=14268301;ProgressColor=16777215;LookupLimit=1000;RunningInIDE=False;IsGENIEOn=False;IsWebOn=False;BrandingRmngEnabled=False;BrandingContactEnabled=False;BrandingSplashEnabled=False;ShowVIPFeatures=False;ApplyFieldRename=False;XMLRenderingSupport=False";

    const string Seed = @"
INSERT INTO connection_type (id, name) VALUES (1, 'ODBC Data Source'), (2, 'Microsoft SQL Server');
INSERT INTO connection_info (id, name, connection_type_id, server, catalog) VALUES (1, 'Sales Database', 1, 'local', 'sales'), (2, 'Ledger Database', 1, 'local', 'ledger');
INSERT INTO container (id, name, connection_info_id, source) VALUES (1, 'Customers', 1, 'customers'), (2, 'Invoices', 1, 'invoices');
INSERT INTO expression (id, name, container_id, source, use_display) VALUES (1, 'Customer Name', 1, 'name', 1), (2, 'Region', 1, 'region', 1);
INSERT INTO groups (id, name) VALUES (1, 'Finance'), (2, 'Sales');
INSERT INTO report (id, name, published, consolidator, locked, protect_book, hide_sheet_1, auto_format_sheet_1, retain_run_instances, instance_audit, distinct_rows, params_to_sheet_2, run_addins, close_on_completion, unlock_report_on_copy, show_in_pastel)
  VALUES (1, 'Monthly Ledger', 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0), (2, 'Sales by Region', 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0), (3, 'Top Customers', 0, 1, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO group_detail (id, group_id, member_id, member_type) VALUES (1, 1, 1, 1), (2, 2, 2, 1), (3, 2, 3, 1);
INSERT INTO report_entity (id, name, report_id, entity_id, report_entity_type_id, sequence_id) VALUES (1, 'Invoices', 1, 2, 1, 1), (2, 'Customers', 2, 1, 1, 1), (3, 'Customers', 3, 1, 1, 1)";

    internal static frmIxsaNixAdmin Open(Repository repo, bool admin)
    {
        foreach (var kv in MainDefaults.Split(';'))
        {
            var p = kv.Split('=');
            modMain.GSesh.set_Item(p[0], p[1] == "False" ? false : p[1] == "True" ? true : int.TryParse(p[1], out var n) ? (object)n : p[1]);
        }
        modConfig.SetEngineConfigOptionDefaults();
        modIxsaNixAdmin.goIxsaNixFactory = new CXLentFactory();
        foreach (var sql in Seed.Split(';')) repo.Scalar(sql);

        // As Main's ADMIN branch (connection types under the root) or its report-manager branch
        // (folders under the root) builds the root before it asks the factory for the browser.
        modIxsaNixAdmin.eLaunchMode = admin ? modIxsaNixAdmin.eRunMode.eAdmin : modIxsaNixAdmin.eRunMode.eClient;
        var root = new CXLentRoot
        {
            RootTypeKey = "Root",
            RootTypeName = modIxsaNixAdmin.GLOB.AXLentAdmin.GetLabel(admin ? "OBJ_ENTERPRISE" : "OBJ_HOME"),
            ChildrenBrowseClassID = admin ? "CXLentConTyp" : "CXLentGroup",
            INIFileEdit = admin,
            INIFile = modIxsaNixAdmin.GAPP.ININame
        };
        PLLIB.IBrowsable node = root;
        var frm = modIxsaNixAdmin.goIxsaNixFactory.GetIxsaNixBrowser(ref node, admin ? frmIxsaNixAdmin.enumModes.eAdministrator : frmIxsaNixAdmin.enumModes.eRunRepots, 2, 11000, 8000);
        Assert.False(frm.ErrorsLoading);
        return frm;
    }

    // Double-clicks every row not yet opened, level by level.
    internal static void ExpandAll(frmIxsaNixAdmin frm, int levels)
    {
        for (int i = 0; i < levels; i++)
            foreach (var item in new List<ListViewItem>(Rows(frm)))
                if (!frm.itemExpandedState.ContainsKey(item)) { var it = item; frm.ExpandNode(ref it); }
    }

    static IEnumerable<ListViewItem> Rows(frmIxsaNixAdmin frm) { foreach (ListViewItem it in frm.lstExplore.Items) yield return it; }

    static List<string> Names(frmIxsaNixAdmin frm) { var l = new List<string>(); foreach (var it in Rows(frm)) l.Add(new string(' ', it.IndentCount) + it.Text); return l; }

    // Selects a row as a click does, so the menu handlers act on it.
    internal static void Click(frmIxsaNixAdmin frm, string name)
    {
        foreach (var it in Rows(frm))
            if (it.Text == name) { it.Selected = true; it.Focused = true; frm.mnuRefresh_Click(); return; }
        throw new ArgumentException(name);
    }

    [Fact]
    public void AdministratorBrowsesConnectionTypesConnectionsContainersAndExpressions()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = Open(repo, true);
            ExpandAll(frm, 4);

            Assert.Equal(new[] { "Enterprise", " Microsoft SQL Server", " ODBC", " ODBC Data Source", "  Ledger Database", "  Sales Database",
                "   Customers", "    Customer Name", "    Region", "   Invoices" }, Names(frm));
            frm.Dispose();
        }
    }

    [Fact]
    public void ReportExplorerBrowsesFoldersReportsAndTheirSections()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = Open(repo, false);
            ExpandAll(frm, 2);

            Assert.Equal(new[] { "Home", " Finance", "  Monthly Ledger", " Sales", "  Sales by Region", "  Top Customers" }, Names(frm));

            foreach (var it in Rows(frm)) if (it.Text == "Top Customers") { var r = it; frm.ExpandNode(ref r); }
            Assert.Contains("   Source Container", Names(frm));
            frm.Dispose();
        }
    }

    // Copy on a report, paste on another folder: the copy is a new report in that folder.
    [Fact]
    public void CopyAndPasteAReportIntoAnotherFolder()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = Open(repo, false);
            ExpandAll(frm, 2);

            Click(frm, "Monthly Ledger");
            frm.mnuCopy_Click(null, EventArgs.Empty);
            Click(frm, "Sales");
            frm.mnuPaste_Click(null, EventArgs.Empty);

            Assert.Equal(4L, Convert.ToInt64(repo.Scalar("SELECT count(*) FROM report")));
            Assert.Equal(3L, Convert.ToInt64(repo.Scalar("SELECT count(*) FROM group_detail WHERE group_id = 2")));
            Assert.Contains("  Copy of Monthly Ledger", Names(frm));
            // the source stays where it was, with its container
            Assert.Equal(1L, Convert.ToInt64(repo.Scalar("SELECT count(*) FROM group_detail WHERE group_id = 1")));
            frm.Dispose();
        }
    }

    // Next moves the explorer one row down on each press, Previous one row up.
    [Fact]
    public void NextAndPreviousStepThroughTheRows()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = Open(repo, false);
            ExpandAll(frm, 2);

            Click(frm, "Finance");
            frm.mnuMoveNext_Click(null, EventArgs.Empty);
            frm.mnuMoveNext_Click(null, EventArgs.Empty);
            Assert.Equal("Sales", frm.lstExplore.FocusedItem.Text);
            frm.mnuMovePrevious_Click(null, EventArgs.Empty);
            Assert.Equal("Monthly Ledger", frm.lstExplore.FocusedItem.Text);
            frm.Dispose();
        }
    }

    // Lock sets the report's locked flag through the property editor's save, and the row then
    // takes the locked report icon; unlock clears it. The password prompts (unlock password and
    // its confirmation, then the password to unlock) are answered alike.
    [Fact]
    public void LockAndUnlockAReport()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = Open(repo, false);
            ExpandAll(frm, 2);
            EventHandler answer = (s, e) => { foreach (var p in Application.OpenForms.OfType<frmPicker>().Where(f => f.Visible).ToList()) { p.txtInput.Text = "pw"; p.cmdOk.PerformClick(); } };
            Application.Idle += answer;
            try
            {
                Click(frm, "Top Customers");
                frm.mnuLock_Click(null, EventArgs.Empty);
                Assert.NotEqual(0L, Convert.ToInt64(repo.Scalar("SELECT locked FROM report WHERE id = 3")));
                Assert.Contains(Rows(frm), it => it.Text == "Top Customers" && it.ImageKey == "LockedReport");

                frm.mnuUnLock_Click(null, EventArgs.Empty);
                Assert.Equal(0L, Convert.ToInt64(repo.Scalar("SELECT locked FROM report WHERE id = 3")));
            }
            finally { Application.Idle -= answer; }
            frm.Dispose();
        }
    }

    // SNAPIN PLPLUGD.PLSecMaster: past its licence and security checks Main's snap-in branch makes
    // the snap-in object (as written there, always a PLSERIAL.PLCompany; the ProgId picks the
    // properties set on it), gives it the repository and settings file, and shows it in the
    // explorer in snap-in mode, its rows the repository's companies.
    [Fact]
    public void SecurityManagerSnapInShowsInTheExplorer()
    {
        using (var repo = CoreStart.Start())
        {
            foreach (var kv in MainDefaults.Split(';')) { var p = kv.Split('='); modMain.GSesh.set_Item(p[0], p[1] == "False" ? false : p[1] == "True" ? true : int.TryParse(p[1], out var n) ? (object)n : p[1]); }
            modConfig.SetEngineConfigOptionDefaults();
            modIxsaNixAdmin.goIxsaNixFactory = new CXLentFactory();
            repo.Scalar("INSERT INTO company (id, name) VALUES (1, 'Demo Trading'), (2, 'Demo Holdings')");
            modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eClientSnapIn;
            modIxsaNixAdmin.gstrBrowsableClassID = "PLPLUGD.PLSecMaster";

            var snapIn = Activator.CreateInstance(Type.GetType("PLSERIAL.PLCompany, PLSERIAL"));
            var details = (PLLIB.ISnapDetails)snapIn;
            details.INIFile = modIxsaNixAdmin.GAPP.ININame;
            string none = "";
            details.ConnectionString = modIxsaNixAdmin.SVDConn(ref none);
            var node = (PLLIB.IBrowsable)snapIn;
            var frm = modIxsaNixAdmin.goIxsaNixFactory.GetIxsaNixBrowser(ref node, frmIxsaNixAdmin.enumModes.eSnapIn, 2, 11000, 8000);

            Assert.False(frm.ErrorsLoading);
            Assert.Equal(details.Title, frm.Text);
            Assert.Equal(new[] { "Demo Holdings", "Demo Trading" }, new SortedSet<string>(Names(frm)));
            frm.Dispose();
        }
    }

    // History on a report opens the run-history window: the report's instances, newest first.
    [Fact]
    public void HistoryListsAReportsRunsNewestFirst()
    {
        using (var repo = CoreStart.Start())
        {
            var frm = Open(repo, false);
            repo.Scalar("INSERT INTO instance (id, name, report_id, started_at) VALUES (1, 'Top Customers 1 Dec', 3, '2026-12-01 08:00'), (2, 'Top Customers 8 Dec', 3, '2026-12-08 08:00'), (3, 'Monthly Ledger 8 Dec', 1, '2026-12-08 09:00')");
            ExpandAll(frm, 2);

            Click(frm, "Top Customers");
            frm.ActiveControl = frm.lstExplore;
            frm.mnuHistory_Click(null, EventArgs.Empty);

            frmIxsaNixAdmin history = null;
            foreach (Form f in Application.OpenForms) if (f is frmIxsaNixAdmin h && h.Mode == frmIxsaNixAdmin.enumModes.eHistory) history = h;
            Assert.Equal("History", history.Text);
            Assert.Equal(new[] { "Top Customers 8 Dec", "Top Customers 1 Dec" }, Names(history));
            history.Dispose();
            frm.Dispose();
        }
    }
}
