using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using ExcelDna.Integration;
using Microsoft.Office.Interop.Excel;
using ValmeVex.ExcelFunctions;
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
        // An answer comes back as a value or as the cell's error text, never as an exception.
        Assert.NotNull(glCurrentYear.Invoke(null, new object[] { "01" }));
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
}
