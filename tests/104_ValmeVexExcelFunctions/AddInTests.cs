using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Reflection;
using ExcelDna.Integration;
using Microsoft.Office.Interop.Excel;
using ValmeVex.ExcelFunctions;
using ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration;
using Xunit;

public class AddInTests
{
    static readonly object Gate = new object();
    static Exception _autoOpenError;
    static bool _opened;

    // Does the loader's part: creates the add-in and calls AutoOpen once for the process.
    static void OpenAddIn()
    {
        lock (Gate)
        {
            if (_opened) return;
            _opened = true;
            try { new ThisAddIn().AutoOpen(); } catch (Exception ex) { _autoOpenError = ex; }
        }
    }

    static Workbook NewBIWorkbook(string metadataPath)
    {
        var wb = ((Application)ExcelDnaUtil.Application).Workbooks.Add();
        wb.Names.Add("ENG_BI_REPOS_PATH", "=\"" + metadataPath + "\"");
        return wb;
    }

    [Fact]
    public void AutoOpenRegistersTheReportingAssemblysFunctionsAndStopsAtTheMessageModePipe()
    {
        OpenAddIn();
        var names = ExcelIntegration.RegisteredFunctions.Keys;
        Assert.Contains("GLCurrentYear", names);
        Assert.Contains("GLOpeningBalance", names);
        // Message-mode named pipes do not exist on Mono: the report designer's pipe server cannot start.
        if (Type.GetType("Mono.Runtime") != null)
            Assert.IsType<PlatformNotSupportedException>(_autoOpenError);

        var glCurrentYear = ExcelIntegration.RegisteredFunctions["GLCurrentYear"];
        Assert.Equal("The argument Company is empty.", glCurrentYear.Invoke(null, new object[] { "" }));
        NewBIWorkbook(Path.GetTempPath());
        // A workbook without the data model's sheets gives #N/A.
        Assert.Equal(ExcelError.ExcelErrorNA, glCurrentYear.Invoke(null, new object[] { "01" }));
    }

    // A data sheet as the data load leaves it: the block named RawData, each column named by its heading.
    static void DataSheet(Workbook wb, string name, params object[][] rows)
    {
        var ws = (Worksheet)wb.Worksheets.Add();
        ws.Name = name;
        for (int r = 0; r < rows.Length; r++)
            for (int c = 0; c < rows[0].Length; c++) ws.Cells[r + 1, c + 1].Value = rows[r][c];
        ws.Names.Add("RawData", ws.Range[ws.Cells[1, 1], ws.Cells[rows.Length, rows[0].Length]]);
        for (int c = 0; c < rows[0].Length; c++) ws.Names.Add((string)rows[0][c], ws.Range[ws.Cells[1, c + 1], ws.Cells[rows.Length, c + 1]]);
    }

    // No licence key is made: the test sets what the activation's and the store's licence checks
    // leave for a licensed book (valid for the functions; the store's tables set up and checked).
    static void BeginBehindTheLicence()
    {
        const BindingFlags Private = BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;
        typeof(ThisAddIn).GetField("_currwbisvalidforfunctions", Private).SetValue(null, true);
        var store = ThisAddIn.CurrentWBMemStore;
        typeof(MemStore).GetMethod("SetupMemDBFromDWDataModel", Private).Invoke(store, null);
        typeof(MemStore).GetField("mblnMemDBSetupDone", Private).SetValue(store, true);
    }

    [Fact]
    public void GLFunctionsComputeFromTheDataWorkbookBehindItsLicence()
    {
        OpenAddIn();
        string file = Path.Combine(Path.GetTempPath(), "gl-" + Guid.NewGuid().ToString("N") + ".xlsx");
        var wb = NewBIWorkbook(Path.GetTempPath());
        DataSheet(wb, "Companies", new object[] { "CompanyCode", "CompanyName", "CurrentYear", "CurrentPeriod" },
            new object[] { "01", "Abbey Ltd", "2024", "3" }, new object[] { "02", "Brook Ltd", "2023", "12" });
        DataSheet(wb, "Accounts", new object[] { "CompanyCode", "AccountKey", "Account", "AccountDesc", "AccountCategory", "AccountCategoryDesc", "AccountGroup", "AccountGroupDesc", "AccountType" },
            new object[] { "01", "K1", "1000-00", "Cash", "C", "Current", "G", "Assets", "T1" },
            new object[] { "01", "K2", "4000-00", "Sales", "I", "Income", "R", "Revenue", "T2" });
        DataSheet(wb, "AccountTypes", new object[] { "CompanyCode", "AccountType", "AccountTypeDesc" }, new object[] { "01", "T1", "Asset" });
        DataSheet(wb, "BeginningBalances", new object[] { "CompanyCode", "AccountKey", "FiscalYear", "BeginningBalance" },
            new object[] { "01", "K1", "2024", 150.0 }, new object[] { "01", "K2", "2024", 40.0 }, new object[] { "01", "K1", "2023", 99.0 });
        DataSheet(wb, "MainAccounts", new object[] { "CompanyCode", "MainAccountCode", "MainAccountDesc" }, new object[] { "01", "1000", "Bank" });
        DataSheet(wb, "Actuals", new object[] { "CompanyCode", "AccountKey", "FiscalYear", "FiscalPeriod", "ActualAmount", "DebitAmount", "CreditAmount" },
            new object[] { "01", "K1", "2024", "1", 5.0, 5.0, 0.0 }, new object[] { "01", "K1", "2024", "2", -2.0, 0.0, 2.0 }, new object[] { "01", "K1", "2024", "3", 7.0, 7.0, 0.0 });
        DataSheet(wb, "Budgets", new object[] { "CompanyCode", "AccountKey", "BudgetCode", "FiscalYear", "FiscalPeriod", "BudgetAmount", "DebitAmount", "CreditAmount" },
            new object[] { "01", "K2", "B1", "2024", "1", 30.0, 0.0, 30.0 });
        wb.SaveAs(file);
        wb.Close();
        ((Application)ExcelDnaUtil.Application).Workbooks.Open(file);

        var fn = ExcelIntegration.RegisteredFunctions;
        Assert.Equal("Report Designer license required", fn["GLCurrentYear"].Invoke(null, new object[] { "01" }));

        BeginBehindTheLicence();
        Assert.Equal("2024", fn["GLCurrentYear"].Invoke(null, new object[] { "01" }));
        Assert.Equal("Abbey Ltd, Brook Ltd", fn["GLCompanyName"].Invoke(null, new object[] { "01,02" }));
        Assert.Equal(190.0, fn["GLOpeningBalance"].Invoke(null, new object[] { "*", "2024", "01", "", "", "", "", "", "", "", "" }));
        Assert.Equal(200.0, fn["GLClosingBalance"].Invoke(null, new object[] { "*", "2024", "3", "01", "", "", "", "", "", "", "", "", "" }));
        File.Delete(file);
    }

    static int CountMatches(GLLinkOperand op, string[] accounts) =>
        accounts.Count(a => op is GLAccountRange r ? r.IsMatch(a) : string.Equals(op.Text, a, StringComparison.OrdinalIgnoreCase) || op.Text == "*");

    [Fact]
    public void GLLinkExpressionMatchesAccountsPerOperand()
    {
        string[] accounts = { "1000-00", "4000-00", "4500-10", "5000-00" };
        var expr = new GLLinkExpression("4000-00 TO 4999-99 - 1000-00");
        Assert.True(expr.IsValid);
        Assert.Equal(1.0, expr.Evaluate(op => CountMatches(op, accounts)));
    }

    [Fact]
    public void GLLinkGroupHoldingAnInnerGroupEndsAtItsOwnBracket()
    {
        var values = new Dictionary<string, double> { ["1000-00"] = 1, ["4000-00"] = 10, ["4500-10"] = 100, ["5000-00"] = 1000, ["6000-00"] = 10000 };
        var expr = new GLLinkExpression("1000-00 - (4000-00 + (4500-10 - 5000-00)) + 6000-00");
        Assert.True(expr.IsValid);
        Assert.Equal(10891.0, expr.Evaluate(op => values[op.Text]));
    }

    [Theory]
    [InlineData("(4000-00 + 1000-00")]
    [InlineData("4000-00 TO")]
    public void MalformedGLLinkIsInvalidAndRefusesEvaluation(string link)
    {
        var expr = new GLLinkExpression(link);
        Assert.False(expr.IsValid);
        Assert.ThrowsAny<Exception>(() => expr.Evaluate(op => 0));
    }

    [Fact]
    public void StringResourceFileKeepsEmptyAndQuoteLedValues()
    {
        string file = Path.GetTempFileName();
        File.WriteAllText(file, "EMPTY,\"\",x\nQUOTED,\"\"\"Total\"\" of %1\"\n");
        var strings = new StringResourceLoader().GetStringsFromCSVResourceFile(file);
        File.Delete(file);
        Assert.Equal(new[] { "EMPTY", "QUOTED" }, strings.Select(s => s.Key));
        Assert.Equal("", strings[0].Value);
        Assert.Equal("\"Total\" of %1", strings[1].Value);
    }

    [Fact]
    public void AccountSetIsSavedToItsSetFileAndLoadedAgain()
    {
        string meta = Path.Combine(Path.GetTempPath(), "accsets-" + Guid.NewGuid().ToString("N"));
        var wb = NewBIWorkbook(meta);
        new AccountSetManager(wb).SaveAccountSet(new GLAccountSet("SET(Revenue)", "Revenue", "Sales accounts", "4000-00 TO 4999-99"));
        new AccountSetManager(wb).SaveAccountSet(new GLAccountSet("SET(Cash)", "Cash", "Bank", "1000-00"));

        var reloaded = new AccountSetManager(wb);
        Assert.Equal(2, reloaded.AccountSets.Count);
        Assert.Equal("4000-00 TO 4999-99", reloaded.GetAccountSet("revenue").AccountSetExpressionText);
        Assert.True(reloaded.GetAccountSet("Cash").IsValid);
        Assert.Throws<Exception>(() => reloaded.GetAccountSet("Payroll"));
        Directory.Delete(meta, true);
    }

    const BindingFlags AnyStatic = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Static;

    [Fact]
    public void DrillDownCountsEachGLFunctionCallOnceBesideANameThatStartsLikeIt()
    {
        // The scans run over every loaded assembly, the reporting functions' one included; on Mono
        // the add-in's own WPF types cannot load and are passed over.
        Assert.True(typeof(Lorvovia.ExcelFunctions.LorvoviaFunctions).IsSubclassOf(typeof(FinancialReportingBase)));
        typeof(FinancialReportingBase).GetField("mlstDrillDownToBalancesFunctions", AnyStatic).SetValue(null, null);
        Assert.Empty(AttributeUtilities.GetReEvaluateFormulaNames());
        var count = typeof(FinancialReportingBase).GetMethod("GetFormulaDrillDownToBalanceSupportedGLFunctionCount", AnyStatic);
        Assert.Equal(1, count.Invoke(null, new object[] { "=GLActualPrior*2+GLActual(\"4000\",\"2024\",\"1\",\"01\")" }));
        Assert.Equal(2, count.Invoke(null, new object[] { "=GLBudgetYTD(\"4000\")-GLBudget(\"4000\")" }));
    }

    [Fact]
    public void StringResourceFillsTenPlaceholdersAndMarksAMissingResource()
    {
        var values = new[] { "a", "b", "c", "d", "e", "f", "g", "h", "i", "j" };
        var table = (Dictionary<string, string>)typeof(IntegratedStringResourceTable).GetField("_stringtable", AnyStatic).GetValue(null);
        var addInType = typeof(ThisAddIn).Assembly.GetType("ValmeVex.ExcelFunctions.StringResourceTable");
        var addInTable = (Dictionary<string, string>)addInType.GetField("_stringtable", AnyStatic).GetValue(null);
        table["TEST_TEN_PLACEHOLDERS"] = addInTable["TEST_TEN_PLACEHOLDERS"] = "%1-%10";
        try
        {
            Assert.Equal("a-j", IntegratedStringResourceTable.GetStringByResourceID("test_ten_placeholders", values));
            Assert.Equal("a-j", addInType.GetMethod("GetStringByResourceID", AnyStatic).Invoke(null, new object[] { "test_ten_placeholders", values }));
        }
        finally { table.Remove("TEST_TEN_PLACEHOLDERS"); addInTable.Remove("TEST_TEN_PLACEHOLDERS"); }
        Assert.Equal("MISSING RESOURCE: NO_SUCH_RESOURCE", IntegratedStringResourceTable.GetStringByResourceID("No_Such_Resource"));
    }

    [Fact]
    public void ReportingTreesAreEnabledByASkinFileThatStartsWithAnXmlDeclaration()
    {
        string sdk = Path.Combine(Path.GetTempPath(), "sdk-" + Guid.NewGuid().ToString("N"));
        string skin = Path.Combine(sdk, "BIRES", "SKIN");
        Directory.CreateDirectory(skin);
        File.WriteAllText(Path.Combine(skin, "Theme.xaml"), "<?xml version=\"1.0\" encoding=\"utf-8\"?>" +
            "<ResourceDictionary xmlns=\"http://schemas.microsoft.com/winfx/2006/xaml/presentation\" xmlns:x=\"http://schemas.microsoft.com/winfx/2006/xaml\" xmlns:system=\"clr-namespace:System;assembly=mscorlib\">" +
            "<system:String x:Key=\"UseReportingTrees\">TRUE</system:String></ResourceDictionary>");
        var infoType = typeof(ThisAddIn).Assembly.GetType("ValmeVex.ExcelFunctions.ExcelFunctionsWorkbookInfo");
        var info = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(infoType);
        var enabled = infoType.GetMethod("IsReportingTreesEnabled", BindingFlags.NonPublic | BindingFlags.Instance);
        Assert.Equal(true, enabled.Invoke(info, new object[] { sdk }));
        Directory.Delete(sdk, true);
    }

    class FixedMemory : ValmeVex.Diagnostics.IMemoryInfo { public long GetPercentageOfMaxRamUsed() => 0; }

    [Fact]
    public void AccountDetailsHoldOnlyTheRequestedCompanyAndKeyPairs()
    {
        var db = new ValmeVex.Data.MemoryDB.Database(new FixedMemory());
        var acc = db.AddTable("Accounts", new[] { "CompanyCode", "AccountKey", "Account" }, new[] { typeof(string), typeof(string), typeof(string) });
        acc.AddRow(new object[] { "01", "K1", "1000-00" });
        acc.AddRow(new object[] { "01", "K2", "4000-00" });
        acc.AddRow(new object[] { "02", "K1", "1000-00" });
        acc.AddRow(new object[] { "02", "K2", "4000-00" });
        var config = new RDAConfiguration { ReportingDomainModel = new ReportingDomainConfig { DomainObjects = new[] { new ReportingDomainObjectConfig {
            Name = "Accounts",
            Properties = new[] { new ReportingDomainObjectProperty { Name = "Company", DataSourceName = "CompanyCode" }, new ReportingDomainObjectProperty { Name = "AccountKey", DataSourceName = "AccountKey" } },
            LoadQuery = new ConfigQuery { SELECTColumns = new[] { "CompanyCode", "AccountKey", "Account" }.Select(c => new ConfigSELECTColumn { Name = c, AliasName = c }).ToArray(), FROM = new ConfigFROM { TableName = "Accounts" } } } } } };
        var rs = new AccountQueryUtilities(null, config).GetAccountDetails(db, new List<UniqueAccountId> {
            new UniqueAccountId { Company = "01", AccountKey = "K1" }, new UniqueAccountId { Company = "02", AccountKey = "k2" } });
        Assert.Equal(new[] { "01|K1", "02|K2" }, rs.Rows.Select(r => r.Values[0] + "|" + r.Values[1]).OrderBy(x => x).ToArray());
    }

    [Fact]
    public void CacheEvictsTheLeastRecentlyReadEntry()
    {
        var cache = new GLLinkAccountsCache();
        var entry = new Dictionary<string, Account>();
        cache.AddEntry("A", ref entry);
        cache.AddEntry("B", ref entry);
        cache.AddEntry("C", ref entry);
        cache.GetEntry("A", ref entry);
        cache.GetEntry("B", ref entry);
        Assert.True(cache.ClearLRU());
        Assert.False(cache.GetEntry("C", ref entry));
        Assert.True(cache.ClearLRU());
        Assert.True(cache.GetEntry("B", ref entry));
        Assert.False(cache.GetEntry("A", ref entry));
    }

    [Fact]
    public void ReportingTreeViewShowsOnlyTheLastTreeSet()
    {
        var view = new IntelligenceReportingTreeView();
        foreach (var unit in new[] { "Europe", "Asia" })
        {
            var root = new Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity("R", "Root");
            root.AddChild(new Evdavia.NET.ReportTreeInterfaces.ReportTreeEntity(unit, unit));
            view.SetTree(unit + " tree", root);
        }
        Assert.Equal(new[] { "Asia" }, view.mettvwReportingTree.Nodes.Select(n => n.NodeText));
    }
}
