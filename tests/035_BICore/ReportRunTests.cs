using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BICore;
using FENVELIN.Tests;
using Microsoft.VisualBasic;
using Xunit;

// Report runs as the -R/-G/-B/-RQ branch of the start calls them, behind the integration's licence
// check: a report whose connection reaches a small SQLite source database, its SQL built from the
// repository, run over ADO, with parameters, the request queue and the unattended log.
public class ReportRunTests
{
    // The repository with the session values Main sets before a report run, the source database
    // "sales", and report 7 "Sales" (region, amount of every sale), report 8 "By region" (the
    // same with a parameter on region), both in folder 9.
    internal static Repository Start(string source = "sales", int planner = 0)
    {
        var repo = CoreStart.Start();
        modCommonExtensions.ErrorStack = null;   // each run is a new process: no errors left pushed
        foreach (var kv in new (string, object)[] { ("SolutionID", 33), ("SQLSVD", true), ("SQLCESVD", false), ("ETL_APPLY_SQL_TRANSLATE", false),
            ("IntegratedRepsOnly", false), ("PastelRepsOnly", "False"), ("AbsolutePathing", 0), ("ShowExecTimings", 0), ("ProfileExec", 0), ("@SECURITY_MODEL_ID@", 0),
            ("@PSWDAUTOGET@", 0), ("@LOGON_USER@", ""), ("@LOGON_PASSWORD@", ""), ("@TENANT_ID@", ""), ("@TENANT_CODE@", ""), ("@LANGCODE@", "en"),
            ("LicenseLevel", -1), ("UseRemotePervasiveServer", false), ("DisableSQLParse", false), ("RequestID", ""), ("ExternalDataFile", ""),
            ("DefaultTemplatePath", Path.GetTempPath()), ("RequestUpdateLockRetries", 2), ("RequestUpdateLockRetryLogging", false), ("IsOLAPOn", false), ("IsETLOn", false), ("@USER_ACCESS_LEVEL_ID@", 0), ("IsSecurityOn", false) })
            modMain.GSesh.set_Item(kv.Item1, kv.Item2);
        modIxsaNixAdmin.goIxsaNixFactory = new CXLentFactory();
        modIxsaNixAdmin.goShellInfo = new CShellUIInfo();
        modIxsaNixAdmin.gblnUnattendedExec = true;
        // The unattended log the start names: the shared data folder, backslash-joined, and
        // BICoreUnattended.Log.
        LogDir = Path.Combine(Path.GetTempPath(), "bicore-runs");
        modIxsaNixAdmin.GLOB.Logger.SetLogFile(LogDir + "\\BICoreUnattended.Log");
        string src = Path.Combine(Path.GetTempPath(), "src-" + Guid.NewGuid().ToString("N") + ".db");
        using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + src))
        {
            cn.Open();
            foreach (var s in new[] { "CREATE TABLE sales (region VARCHAR(20), amount INTEGER)", "INSERT INTO sales VALUES ('North', 10)", "INSERT INTO sales VALUES ('South', 20)", "INSERT INTO sales VALUES ('North', 5)" })
                new OdbcCommand(s, cn).ExecuteNonQuery();
        }
        foreach (var s in new[] {
            "INSERT INTO connection_type (id, name, format, sql_standard_id, supports_async_exec, distinct_support, literals_support, subquery_support, groupby_support) VALUES (1, 'SQLite', 'Driver=SQLite3;Database=%CAT%', 1, 0, -1, -1, -1, -1)",
            "INSERT INTO connection_info (id, name, connection_type_id, catalog, server, uid, pwd) VALUES (3, 'Sales DB', 1, '" + src + "', '', '', '')",
            "INSERT INTO container (id, name, connection_info_id, source, is_join, extra_int_1) VALUES (4, 'Sales', 3, '" + source + "', 0, " + planner + ")",
            "INSERT INTO expression (id, name, container_id, source, adtype, is_raw_field, use_dropdown) VALUES (5, 'Region', 4, 'sales.region', 200, 0, 0)",
            "INSERT INTO expression (id, name, container_id, source, adtype, is_raw_field, use_dropdown) VALUES (6, 'Amount', 4, 'sales.amount', 3, 0, 0)",
            "INSERT INTO report (id, name, distinct_rows, consolidator, published, top_rows) VALUES (7, 'Sales', 0, 0, 0, 0)",
            "INSERT INTO report (id, name, distinct_rows, consolidator, published, top_rows, render_method) VALUES (8, 'By region', 0, 0, 0, 0, -1)",
            "INSERT INTO groups (id, name) VALUES (9, 'Sales reports')",
            "INSERT INTO group_detail (id, group_id, member_id, member_type) VALUES (1, 9, 7, 1)",
            "INSERT INTO group_detail (id, group_id, member_id, member_type) VALUES (2, 9, 8, 1)" })
            repo.Scalar(s);
        int n = 0;
        foreach (var (rep, entity, type, op) in new[] { (7, 4, 1, 0), (7, 5, 2, 0), (7, 6, 2, 0), (8, 4, 1, 0), (8, 5, 2, 0), (8, 6, 2, 0), (8, 5, 4, 1) })
            repo.Scalar($"INSERT INTO report_entity (id, name, report_id, entity_id, report_entity_type_id, sequence_id, aggregator, operator_id, boolean_or_filter) VALUES ({++n}, 'Region', {rep}, {entity}, {type}, {n}, 0, {op}, 0)");
        modMain.GSesh.set_Item("ConTypDriverSupport", modIxsaNixStart.GetConTypSupportMatrix());
        modMain.GSesh.set_Item("AbortIfNoData", modIxsaNixRender.GetAbortIfNoData());
        return repo;
    }

    static string LogDir;

    // The report's rows, as a union or parallel-filter run asks for them (data only, no render).
    static ADODB.Recordset Run(int id)
    {
        ADODB.Recordset rs = null; bool noData = false;
        modRunReport.RunReportByID(id, ref modIxsaNixAdmin.goShellInfo, -1, false, "", true, ref rs, false, false, false, "", CXLentRender.eSupportedOutputFormats.eXLS, false, false, "", null, ref noData);
        return rs;
    }

    static string Rows(ADODB.Recordset rs)
    {
        string all = "";
        for (rs.MoveFirst(); !rs.EOF; rs.MoveNext()) all += rs.Fields[0].Value + ":" + rs.Fields[1].Value + " ";
        return all.Trim();
    }

    [Fact]
    public void ReportRunsItsQueryOnTheSourceDatabase()
    {
        using (Start())
            Assert.Equal("North:10 South:20 North:5", Rows(Run(7)));
    }

    // A built-in system variable in the report's SQL takes its value under the shipped INI,
    // which names no variables of its own.
    [Fact]
    public void BuiltInSystemVariableInTheSqlIsSubstituted()
    {
        using (var repo = Start())
        {
            modMain.GSysVars = null;   // a new process: no container variables left from an earlier run
            repo.Scalar("INSERT INTO expression (id, name, container_id, source, adtype, is_raw_field, use_dropdown) VALUES (12, 'Year', 4, '@YEAR@', 3, 0, 0)");
            repo.Scalar("INSERT INTO report (id, name, distinct_rows, consolidator, published, top_rows) VALUES (10, 'Year', 0, 0, 0, 0)");
            foreach (var (id, entity, type) in new[] { (21, 4, 1), (22, 5, 2), (23, 12, 2) })
                repo.Scalar($"INSERT INTO report_entity (id, name, report_id, entity_id, report_entity_type_id, sequence_id, aggregator, operator_id, boolean_or_filter) VALUES ({id}, 'Year', 10, {entity}, {type}, {id}, 0, 0, 0)");
            int y = DateTime.Now.Year;
            Assert.Equal($"North:{y} South:{y} North:{y}", Rows(Run(10)));
        }
    }

    // The picker that fills a report filter's value with a system variable lists the built-in
    // variables under the shipped INI and gives back the one chosen.
    [Fact]
    public void SystemVariablePickerListsTheBuiltInVariables()
    {
        using (Start())
        {
            modMain.GSysVars = null;
            EventHandler answer = (s, e) =>
            {
                foreach (frmPicker p in Application.OpenForms.OfType<frmPicker>().Where(f => f.Visible).ToList())
                {
                    p.lvwSelect.Items.Cast<ListViewItem>().First(i => i.Text == "@YEAR@").Selected = true;
                    p.cmdOk.PerformClick();
                }
            };
            Application.Idle += answer;
            try { Assert.Equal("@YEAR@", modParameter.SubstituteSysVars("", false, true)); }
            finally { Application.Idle -= answer; }
        }
    }

    // A filter added to a report is stored without an aggregator or an OR flag, as are its
    // columns: those nulls read as none and AND, and the filter narrows the rows (a sale
    // without a region is left out by "is not null").
    [Fact]
    public void FilterStoredWithoutAggregatorOrOrFlagNarrowsTheRows()
    {
        using (var repo = Start())
        {
            using (var cn = new OdbcConnection("Driver=SQLite3;Database=" + repo.Scalar("SELECT catalog FROM connection_info WHERE id = 3")))
            {
                cn.Open();
                new OdbcCommand("INSERT INTO sales VALUES (NULL, 7)", cn).ExecuteNonQuery();
            }
            repo.Scalar("INSERT INTO report (id, name, distinct_rows, consolidator, published, top_rows) VALUES (10, 'With region', 0, 0, 0, 0)");
            foreach (var (id, entity, type, op) in new[] { (21, 4, 1, "NULL"), (22, 5, 2, "NULL"), (23, 6, 2, "NULL"), (24, 5, 3, "15") })
                repo.Scalar($"INSERT INTO report_entity (id, name, report_id, entity_id, report_entity_type_id, sequence_id, operator_id, aggregator) VALUES ({id}, 'Region', 10, {entity}, {type}, {id}, {op}, NULL)");
            Assert.Equal("North:10 South:20 North:5", Rows(Run(10)));
        }
    }

    // A union of four reports with a parameter each numbers the parameters across all earlier
    // members, so each value of a scheduled run goes to its own member (as the report manager
    // schedules it).
    [Fact]
    public void UnionOfFourReportsGivesEachMemberItsOwnParameter()
    {
        using (var repo = Start())
        {
            modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eClient;
            repo.Scalar("INSERT INTO report (id, name, distinct_rows, consolidator, published, top_rows) VALUES (12, 'Regions', 0, 3, 0, 0)");
            foreach (var id in new[] { 31, 32, 33, 34 })
                repo.Scalar($"INSERT INTO report_entity (id, name, report_id, entity_id, report_entity_type_id, sequence_id) VALUES ({id}, 'By region', 12, 8, 9, {id})");
            string each = "{PARAM:Region}{/PARAM:Region}[_]{0}[_]Region";
            Assert.Equal(string.Join("~~", new[] { "North", "South", "East", "West" }.Select(v => each.Replace("{0}", v))),
                modIxsaNixReport.GetReport(12).GetParamString(new object[] { "North", "South", "East", "West" }));
        }
    }

    // An unattended run writes each step of the query's progress to the unattended log.
    [Fact]
    public void UnattendedRunLogsItsProgress()
    {
        using (Start())
        {
            if (Directory.Exists(LogDir)) Directory.Delete(LogDir, true);
            Run(7);
            string text = File.ReadAllText(Path.Combine(LogDir, "BICoreUnattended.Log"));
            Assert.Contains("Connecting", text);
            Assert.Contains("Connected", text);
        }
    }

    // The parameter comes off the stack the command line or request pushed; without one the
    // prompt asks, and a cancelled prompt ends the run without data.
    [Fact]
    public void ParameterFromTheStackOrThePrompt()
    {
        using (Start())
        {
            modParameter.ParamStackString(0, "{PARAM:Region}{/PARAM:Region}|_|North|_|Region");
            Assert.Equal("North:10 North:5", Rows(Run(8)));

            // The prompt waits in its own loop: a timer answers it.
            bool cancel = false;
            var answer = new Timer { Interval = 50 };
            answer.Tick += (s, e) =>
            {
                foreach (Form f in Application.OpenForms.Cast<Form>().ToList())
                    if (f is frmParam p && p.Visible) { p.txtSelect[0].Text = "South"; (cancel ? p.cmdCancel : p.cmdOk).PerformClick(); }
            };
            answer.Start();
            try
            {
                Assert.Equal("South:20", Rows(Run(8)));
                cancel = true;
                Assert.Null(Run(8));
            }
            finally { answer.Dispose(); }
        }
    }

    // Each report takes its own parameters off the end of the stack and leaves the ones before
    // them whole for the next report.
    [Fact]
    public void ParametersComeOffTheStackWhole()
    {
        modParameter.ParamStackString(0, "{PARAM:Year}{/PARAM:Year}|_|2024|_|Year~~{PARAM:Region}{/PARAM:Region}|_|North|_|Region");
        Assert.Equal("{PARAM:Region}{/PARAM:Region}|_|North|_|Region", modParameter.ParamStackString(1));
        Assert.Equal("{PARAM:Year}{/PARAM:Year}|_|2024|_|Year", modParameter.ParamStackString(1));
    }

    // Every row mask pushed for the report's table restricts its rows.
    [Fact]
    public void EveryRowMaskOnTheTableRestrictsTheRows()
    {
        using (Start())
        {
            modParameter.RowMaskStackString(0, "{ROWMASK:sales.region}region = 'North'~~{ROWMASK:sales.amount}amount > 1~~{ROWMASK:sales.amount}amount < 8");
            try { Assert.Equal("North:5", Rows(Run(7))); }
            finally { modParameter.RowMaskStackString(3); }
        }
    }

    // A parameter's value list is split as CSV before each value is wrapped: a first value that
    // starts with an escaped quote is split too, and the split ends.
    [Fact]
    public void ParameterListWhoseFirstValueStartsWithAQuotedWordIsSplit()
    {
        var split = System.Threading.Tasks.Task.Run(() => (object[])modMetaData.GetArratListOFTenantsFromString("\"\"\"Acme\"\" Ltd\",B"));
        Assert.True(split.Wait(TimeSpan.FromSeconds(10)), "the split did not finish");
        Assert.Equal(new object[] { "Acme Ltd", "B" }, split.Result);
    }

    // -G runs the folder's reports in name order and, with abort-if-no-data, stops at the first
    // report without rows ("By region" for a region with no sales), before "Sales" runs.
    [Fact]
    public void GroupStopsAtAReportWithoutData()
    {
        using (Start())
        {
            modParameter.ParamStackString(0, "{PARAM:Region}{/PARAM:Region}|_|Nowhere|_|Region");
            ADODB.Recordset rs = null; bool noData = false;
            Assert.False(modRunReport.RunReportByID(9, ref modIxsaNixAdmin.goShellInfo, -1, true, "", false, ref rs, false, false, true, "", CXLentRender.eSupportedOutputFormats.eXLS, false, false, "", null, ref noData));
            Assert.True(noData);
        }
    }

    // A container marked for the SQL planner runs its query through the bridge and the planner's
    // database engine (ALUNISQL.dll).
    [Fact]
    public void PlannerContainerRunsThroughTheBridge()
    {
        using (Start(planner: -1))
            Assert.Equal("North:10 South:20 North:5", Rows(Run(7)));
    }

    // A query the source database refuses stops the run with the database's message.
    [Fact]
    public void QueryErrorStopsTheRun()
    {
        using (Start("no_such_table"))
        {
            CoreStart.Raises("SQL_EXEC_ERROR_0", () => Run(7));
            Assert.Contains("no_such_table", Information.Err().Description);
        }
    }

    // The select-only check reads tabs as spaces: a query laid out with tabs runs, and a
    // data-changing statement laid out with tabs is refused before it reaches the database.
    [Fact]
    public void TabsInTheSqlAreReadAsSpacesByTheSelectOnlyCheck()
    {
        using (Start())
        {
            string cn = modCoreHelpers.GetConnectionString(3);
            int max = -1; PLLIB.IBrowsable rep = null;
            var exec = new CXLentExec();
            object rs = exec.Exec(cn, "SELECT\tregion,\tamount\tFROM\tsales", false, -1, ref max, ref rep);
            Assert.False(exec.ErrorsOccurred, exec.LastError);
            Assert.Equal("North:10 South:20 North:5", Rows((ADODB.Recordset)rs));
            exec.Exec(cn, "SELECT region FROM sales;\tDELETE\tFROM\tsales", false, -1, ref max, ref rep);
            Assert.Equal(((CErrorII)modIxsaNixAdmin.GLOB.AXLentAdmin.Errors["DESTRUCTIVE_SQL"]).Number, exec.LastErrorNum);
        }
    }

    // -RQ runs a waiting request of the queue: its parameter string feeds the report, and the
    // row records the outcome; a report without rows ends the request as failed before render.
    [Theory]
    [InlineData("-P{PARAM:Region}{/PARAM:Region}|_|Nowhere|_|Region", 3, "", "Failed")]
    [InlineData("", 3, "expects parameters", "")]
    public void RequestRunIsRecordedInTheQueue(string parameters, int status, string error, string steps)
    {
        using (var repo = Start())
        {
            modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eRunReportRequestCmd;
            repo.Scalar("INSERT INTO request (id, name, reportid, parameterstring, status, fileformat) VALUES (11, 'Nightly', 8, '" + parameters + "', 0, 0)");
            modRequest.RunReportRequest(11, Path.Combine(Path.GetTempPath(), "rq-" + Guid.NewGuid().ToString("N")));
            Assert.Equal((long)status, Convert.ToInt64(repo.Scalar("SELECT status FROM request WHERE id = 11")));
            Assert.Contains(error, Convert.ToString(repo.Scalar("SELECT errdescription FROM request WHERE id = 11")));
            Assert.Contains(steps, Convert.ToString(repo.Scalar("SELECT executionstatus FROM request WHERE id = 11")));
        }
    }

    // A request's compressed result written where a longer file already is replaces that file,
    // so it reads back whole; an empty compressed text reads back empty.
    [Fact]
    public void CompressedFileReplacesALongerOneAndReadsBackWhole()
    {
        string dir = Path.Combine(Path.GetTempPath(), "lz-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        string xml = Path.Combine(dir, "r.xml"), packed = Path.Combine(dir, "r.lz"), back = Path.Combine(dir, "back.xml");
        File.WriteAllText(xml, "<rows><row region=\"North\" amount=\"10\"/><row region=\"South\" amount=\"20\"/></rows>");
        File.WriteAllBytes(packed, new byte[4096]);
        File.WriteAllBytes(back, new byte[4096]);
        var lz = new clsCompression();
        lz.CompactFile(xml, packed);
        lz.UnCompactFile(packed, back);
        Assert.Equal(File.ReadAllText(xml), File.ReadAllText(back));
        Assert.Equal("", lz.UncompactString(""));
        Directory.Delete(dir, true);
    }

    // A text compressed to a string reads back as it was.
    [Fact]
    public void CompressedTextReadsBackAsItWas()
    {
        var lz = new clsCompression();
        Assert.Equal("Sales by region", lz.UncompactString(lz.CompactString("Sales by region")));
    }

    // Only a waiting or shelled request runs, and only one that exists.
    [Theory]
    [InlineData(11, 2, "REQUEST_STATUS_NOT_SHELLED")]
    [InlineData(12, 0, "REQUEST_DOES_NOT_EXIST")]
    public void RequestThatCannotRunIsRefused(int id, int status, string key)
    {
        using (var repo = Start())
        {
            repo.Scalar("INSERT INTO request (id, name, reportid, parameterstring, status) VALUES (11, 'Done', 7, '', " + status + ")");
            CoreStart.Raises(key, () => modRequest.RunReportRequest(id, Path.GetTempPath()));
            Assert.Equal((long)status, Convert.ToInt64(repo.Scalar("SELECT status FROM request WHERE id = 11")));
        }
    }

    // A filter on an expression that allows lookups offers its value through the lookup box,
    // which fetches the values from the source when it opens: the field comes without a list.
    [Fact]
    public void FilterOnALookupExpressionOffersTheLookupBox()
    {
        using (var repo = Start())
        {
            repo.Scalar("UPDATE expression SET use_dropdown = 1 WHERE id = 5");
            var filter = new CXLentRptEntity();
            ((PLLIB.IBrowsable)filter).Refresh();
            Assert.True(((PLLIB.IBrowsable)filter).SSeek(7));
            var field = (PLLIB.Cfield)((PLLIB.IEditable)filter).EditFields["comparator"];
            Assert.Equal(PLLIB.enumEditMethod.eEditMethLookUpBox, field.EditMethod);
        }
    }
}
