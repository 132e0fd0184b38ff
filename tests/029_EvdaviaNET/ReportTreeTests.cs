using System;
using System.IO;
using System.Linq;
using Evdavia.NET.ReportingTrees;
using Evdavia.NET.ReportTreeInterfaces;
using Xunit;
using Excel = Microsoft.Office.Interop.Excel;

public class ReportTreeTests
{
    static ReportTreeEntity Tree()
    {
        var root = new ReportTreeEntity("1", "Group", "1000 TO 5999");
        root.AddChild(new ReportTreeEntity("2", "Income", "4000 TO 4999"));
        root.AddChild(new ReportTreeEntity("3", "Costs", "5* OR 6100"));
        return root;
    }

    [Fact]
    public void TreeIsSavedListedCopiedAndMatchedInAWorkbook()
    {
        var wb = new Excel.Application().Workbooks.Add();
        var mgr = new ReportTreeManager(wb);
        mgr.SaveReportTree(Tree(), "Main");
        mgr.SaveReportTree(mgr.CopyReportTree("Main", "Copy"), "Copy");
        Assert.Equal(new[] { "Copy", "Main" }, mgr.GetTreeList().OrderBy(n => n).ToArray());

        var loaded = mgr.GetExistingReportingTree("Copy");
        var costs = loaded.Children.Cast<ReportTreeEntity>().Single(c => c.Name == "Costs");
        Assert.True(costs.MatchRule.IsMatch("5100"));
        Assert.True(costs.MatchRule.IsMatch("6100"));
        Assert.False(costs.MatchRule.IsMatch("4100"));
        mgr.DeleteTree("Main");
        Assert.Equal(new[] { "Copy" }, mgr.GetTreeList());
        Assert.Null(mgr.GetExistingReportingTree("Main"));
    }

    [Fact]
    public void TreeIsSavedAndReadBackInAFolderOfThisMachine()
    {
        string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "Trees");
        var mgr = new ReportTreeManager(dir);
        mgr.SaveReportTree(Tree(), "Main");
        Assert.Equal(new[] { "Main" }, mgr.GetTreeList());
        var loaded = mgr.GetExistingReportingTree("Main");
        Assert.Equal(new[] { "Income", "Costs" }, loaded.Children.Cast<ReportTreeEntity>().Select(c => c.Name));
        Directory.Delete(Path.GetDirectoryName(dir), true);
    }

    [Theory]
    [InlineData("4000 TO 4999", "4500", true)]
    [InlineData("4000 TO 4999", "5000", false)]
    [InlineData("4* AND 41??", "4123", true)]
    [InlineData("4* AND 41??", "4223", false)]
    [InlineData("4100 OR 4200", "4200", true)]
    [InlineData("4100 OR 4200 OR 4300", "4300", true)]
    [InlineData("4* AND 41?? AND *9", "4123", false)]
    [InlineData("41??", "4123", true)]
    [InlineData("41??", "4223", false)]
    public void RulesMatchAccountCodes(string rule, string account, bool match)
    {
        Assert.Equal(match, MatchRuleFactory.GetMatchRule(rule).IsMatch(account));
    }

    [Fact]
    public void EmptyRuleGivesNoRule() => Assert.Null(MatchRuleFactory.GetMatchRule(""));
}
