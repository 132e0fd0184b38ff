using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using BICore;
using FENVELIN.Tests;
using Xunit;

public class QueryToolTests
{
    // The repository with the session values Main sets before the query tool opens, and one
    // connection ("Sales DB") whose catalogue is the repository file itself.
    internal static Repository Start()
    {
        var repo = CoreStart.Start();
        modIxsaNixAdmin.eLaunchMode = modIxsaNixAdmin.eRunMode.eQueryTool;
        modIxsaNixAdmin.gblnUnattendedExec = false;
        foreach (var kv in new (string, object)[] { ("SQLSVD", false), ("SQLCESVD", false), ("DisableSQLParse", false), ("SQLExecTimeoutDefault", 30), ("UseRemotePervasiveServer", false), ("IsOLAPOn", false) })
            modMain.GSesh.set_Item(kv.Item1, kv.Item2);
        repo.Scalar("INSERT INTO connection_type (id, name, format, sql_standard_id, supports_async_exec) VALUES (1, 'SQLite', 'Driver=SQLite3;Database=%CAT%', 1, 0)");
        repo.Scalar("INSERT INTO connection_info (id, name, connection_type_id, catalog, server, uid, pwd) VALUES (3, 'Sales DB', 1, '" + repo.File + "', '', '', '')");
        repo.Scalar("INSERT INTO company (id, name) VALUES (1, 'Acme Ltd')");
        repo.Scalar("INSERT INTO company (id, name) VALUES (2, 'Beta Co')");
        return repo;
    }

    // Text of a message box the core shows, read and closed.
    internal static string CloseMessage(Form f)
    {
        string told = string.Join("|", f.GetType().GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
            .Where(fi => fi.FieldType == typeof(string)).Select(fi => fi.GetValue(f)));
        f.Close();
        return told;
    }

    // QUERY mode with a .sql file: the file opens in the editor of the chosen connection, and
    // Execute fills the grid; with replace, the dialog's answer changes the editor's text.
    internal static (string sql, int rows, string first, string told) Query(string sql, Action<frmSQLDebug> more = null)
    {
        string file = Path.Combine(Path.GetTempPath(), "q-" + Guid.NewGuid().ToString("N") + ".sql");
        File.WriteAllText(file, sql);
        modMain.GSesh.set_Item("SQLQueryFile", file);
        var before = Application.OpenForms.Cast<Form>().ToList();
        string first = null, told = ""; int rows = -1;
        EventHandler drive = (s, e) =>
        {
            var open = Application.OpenForms.Cast<Form>().Where(f => f.Visible && !before.Contains(f)).ToList();
            var r = open.OfType<frmReplace>().FirstOrDefault();
            var q = open.OfType<frmSQLDebug>().FirstOrDefault();
            var m = open.FirstOrDefault(f => !(f is frmReplace) && !(f is frmSQLDebug));
            if (m != null) told += CloseMessage(m);
            else if (r != null)
            {
                r.ReplaceWhat = "company";
                r.ReplaceWith = "tenant";
                r.cmdOK.PerformClick();
            }
            else if (q != null && rows < 0)
            {
                rows = 0;
                q.mnuExecute_Click(null, EventArgs.Empty);
                rows = q.lstDisplayData.Items.Count;
                first = rows > 0 ? string.Join("|", q.lstDisplayData.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text)) : null;
                more?.Invoke(q);
                q.mnuSave_Click(null, EventArgs.Empty);
                q.Close();
            }
        };
        Application.Idle += drive;
        try { modMain.LaunchQueryTool(3); }
        finally { Application.Idle -= drive; }
        string saved = File.ReadAllText(file);
        File.Delete(file);
        return (saved, rows, first, told);
    }

    [Fact]
    public void QueryFileRunsOnTheChosenConnectionAndListsItsRows()
    {
        using (Start())
        {
            var r = Query("SELECT name FROM company ORDER BY name");
            Assert.Equal(2, r.rows);
            Assert.Contains("Acme Ltd", r.first);
            Assert.Equal("", r.told);
        }
    }

    [Fact]
    public void AFaultyQueryIsReportedAndListsNothing()
    {
        using (Start())
        {
            var r = Query("SELECT nosuch FROM company");
            Assert.Equal(0, r.rows);
            Assert.Contains("nosuch", r.told);
        }
    }

    [Fact]
    public void ReplaceChangesEveryOccurrenceAndSaveWritesTheFile()
    {
        using (Start())
        {
            // Mono leaves the window disabled after a dialog that ends by hiding itself, and a
            // disabled window ignores Close: it is enabled again before it closes.
            var r = Query("SELECT name FROM company WHERE id IN (SELECT id FROM company)", q => { q.mnuReplace_Click(null, EventArgs.Empty); q.Enabled = true; });
            Assert.Equal("SELECT name FROM tenant WHERE id IN (SELECT id FROM tenant)", r.sql);
        }
    }

    // Picking the output that is already chosen keeps it: the results stay in the grid.
    [Fact]
    public void PickingTheChosenOutputAgainKeepsIt()
    {
        using (Start())
        {
            bool grid = false, screen = false, excel = true;
            Query("SELECT name FROM company", q =>
            {
                q.mnuToScreen_Click(null, EventArgs.Empty);
                grid = q.lstDisplayData.Visible;
                screen = q.mnuToScreen.Checked;
                excel = q.mnuToExcel.Checked;
            });
            Assert.True(grid);
            Assert.True(screen);
            Assert.False(excel);
        }
    }

    // The script wizard: the chosen command's parameter boxes fill its syntax.
    [Fact]
    public void ScriptWizardFillsTheChosenCommandsParameters()
    {
        using (Start())
        {
            EventHandler drive = (s, e) =>
            {
                var w = Application.OpenForms.OfType<frmInsertScriptWizard>().FirstOrDefault(f => f.Visible);
                if (w == null) return;
                var item = w.lstCmnds.Items.Cast<ListViewItem>().First(i => i.Text == "SET");
                item.Focused = true;
                item.Selected = true;
                w.txtParam[1].Text = "@TOTAL@";
                w.txtParam[2].Text = "100";
                w.cmdOk.PerformClick();
            };
            Application.Idle += drive;
            try { Assert.Equal("#SET# @TOTAL@=100\r\n>>", modETL.GetEvdaviaScriptFromWizard()); }
            finally { Application.Idle -= drive; }
        }
    }

    [Theory]
    [InlineData("#SQL# DELETE FROM t /* old */>>#END#", "#SQL# DELETE FROM t >>#END#", null)]
    [InlineData("#SQL# x /* open", null, "Missing close Comment */")]
    [InlineData("a /* one\r\n/* two */ b", null, "opened on line 1")]
    [InlineData("a */ b /* c */ d", "a */ b  d", null)]
    public void ScriptCommentsAreRemovedAndUnclosedOnesRefused(string script, string left, string error)
    {
        if (error == null) Assert.Equal(left, modAlcScriptLanguage.RemoveScriptComments(script));
        else Assert.Contains(error, Assert.ThrowsAny<Exception>(() => modAlcScriptLanguage.RemoveScriptComments(script)).Message);
    }

    // The insert-table list comes from the connection's schema (OpenSchema); the ADOX catalogue
    // answers whether a table exists.
    [Fact]
    public void SchemaListsTheConnectionsTablesAndTheCatalogueFindsThem()
    {
        using (var repo = Start())
        {
            var s = new CXLentSchema { ConnectionString = repo.ConnectionString, SchemaType = CXLentSchema.eSchemaType.eContainer };
            var b = (PLLIB.IBrowsable)s;
            b.Refresh();
            b.MoveFirst();
            var names = new System.Collections.Generic.List<string>();
            for (; !b.EOF; b.MoveNext()) names.Add(b.Name);
            Assert.Contains("company", names);
            Assert.Contains("connection_info", names);

            var cn = new ADODB.Connection();
            cn.Open(repo.ConnectionString);
            string t = "company", u = "companies";
            Assert.True(modShema.DoesTableExist(ref t, ref cn));
            Assert.False(modShema.DoesTableExist(ref u, ref cn));
            cn.Close();
        }
    }

    // The table list narrowed twice, as the cube dimension list is narrowed once per dimension
    // already in the report, keeps both conditions.
    [Fact]
    public void SchemaListNarrowedTwiceKeepsBothConditions()
    {
        using (var repo = Start())
        {
            var s = new CXLentSchema { ConnectionString = repo.ConnectionString, SchemaType = CXLentSchema.eSchemaType.eContainer };
            var b = (PLLIB.IBrowsable)s;
            b.Refresh();
            s.AddToFilter("TABLE_NAME <> 'company'");
            s.AddToFilter("TABLE_NAME <> 'connection_info'");
            var names = new System.Collections.Generic.List<string>();
            for (b.MoveFirst(); !b.EOF; b.MoveNext()) names.Add(b.Name);
            Assert.DoesNotContain("company", names);
            Assert.DoesNotContain("connection_info", names);
            Assert.Contains("report", names);
        }
    }

    // DSNs come from the ODBC driver manager; the driver list is read from the Windows registry,
    // which has no ODBC keys here, so choosing a driver is refused with its message.
    [Fact]
    public void DataSourceNamesAreListedThroughTheDriverManager()
    {
        using (Start())
        {
            string ini = Path.Combine(Path.GetTempPath(), "odbc-" + Guid.NewGuid().ToString("N") + ".ini");
            File.WriteAllText(ini, "[SalesDSN]\nDriver=SQLite3\nDatabase=sales.db\n\n[StockDSN]\nDriver=SQLite3\nDatabase=stock.db\n");
            string old = Environment.GetEnvironmentVariable("ODBCINI");
            Environment.SetEnvironmentVariable("ODBCINI", ini);
            try
            {
                Assert.True(modDSN.DoesDSNExist("stockdsn"));
                Assert.False(modDSN.DoesDSNExist("PayrollDSN"));
                var list = (object[,])modDSN.GetDSNList();
                Assert.Equal(2, list.GetUpperBound(1));
                object parent = null; Microsoft.VisualBasic.Collection aliases = null;
                Assert.Contains("SQLite3", Assert.ThrowsAny<Exception>(() => modDSN.UserSelectODBCDriver(false, "SQLite3", 6000, 4000, ref parent, ref aliases)).Message);
            }
            finally { Environment.SetEnvironmentVariable("ODBCINI", old); File.Delete(ini); }
        }
    }

    // A container's source written with its schema and an alias lists the table's columns under
    // the alias the query uses.
    [Fact]
    public void ColumnsOfASchemaQualifiedTableComeUnderItsAlias()
    {
        using (var repo = Start())
        {
            var cn = new ADODB.Connection();
            cn.Open(repo.ConnectionString);
            var fields = modShema.GetFieldsII(ref cn, "[main].[company] AS c", CXLentContainer.eContainerTypes.eTable, 0);
            var names = new System.Collections.Generic.List<string>();
            for (fields.MoveFirst(); !fields.EOF; fields.MoveNext()) names.Add((string)fields.Fields["FQD_COLUMN_SOURCE"].Value);
            Assert.Contains("[c].[name]", names);
            Assert.All(names, n => Assert.StartsWith("[c].", n));
            cn.Close();
        }
    }
}
