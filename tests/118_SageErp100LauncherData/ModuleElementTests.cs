using System.IO;
using System.Linq;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Xunit;

public class ModuleElementTests
{
    [Fact]
    public void LoadsModulesMenusAndTasksAndDropsBrokenLines()
    {
        File.WriteAllLines(Path.Combine(PathingUtils.Launcher, MenuFile.Module), new[]
        {
            "module=Accounts Receivable;1",
            "menu=Main",
            "Customer Maintenance;0000100001;G",
            "Customer view;0000100004;G",
            "broken line",
            "module=General Ledger;2",
            "menu=Main",
            "Account Maintenance;0000200001;G",
            "module=Empty"
        });

        var modules = ModuleElement.LoadElements();

        Assert.Equal(new[] { "Accounts Receivable", "General Ledger" }, modules.Select(m => m.Description));
        var menu = modules[0].Children.Single();
        Assert.Equal("1001", menu.Id);
        Assert.Equal(new[] { "10010000100001", "10010000100004" }, menu.Children.Select(t => t.Id));
        Assert.Equal("x", menu.Children[1].ImageId);
        Assert.Equal(ElementType.Task, menu.Children[0].ElementType);
    }

    [Fact]
    public void ABadTaskOrMenuLineDropsOnlyItselfAndTheTasksUnderIt()
    {
        File.WriteAllLines(Path.Combine(PathingUtils.Launcher, MenuFile.Module), new[]
        {
            "module=Accounts Receivable;1",
            "menu=Main",
            "Customer Maintenance;0000100001;G",
            "Invoice Entry;0000100002",
            "Cash Receipts Entry;0000100003;G",
            "menu=",
            "Sales Journal;0000100004;G",
            "menu=Reports",
            "Aged Invoice Report;0000100005;G"
        });

        var module = ModuleElement.LoadElements().Single();

        Assert.Equal(new[] { "Main", "Reports" }, module.Children.Select(m => m.Description));
        Assert.Equal(new[] { "Customer Maintenance", "Cash Receipts Entry" }, module.Children[0].Children.Select(t => t.Description));
        Assert.Equal("Aged Invoice Report", module.Children[1].Children.Single().Description);
    }

    [Fact]
    public void FileMenuThatFollowsAnOpenMenuIsListedWithItsItems()
    {
        File.WriteAllLines(Path.Combine(PathingUtils.Launcher, MenuFile.File), new[] { "menu=Reports", "Aged debtors;0000100010", "menu=Tools", "Backup;0000100020", "menu=*" });

        var menus = FileElement.LoadElements();

        Assert.Equal(new[] { "Reports", "Tools" }, menus.Select(m => m.Description));
        Assert.Equal("Backup", menus[1].Children.Single().Description);
    }

    [Fact]
    public void SortsByDescriptionOrNaturalOrder()
    {
        var list = new[] { "b", "A", "c" }.Select((d, i) => (Sage.Erp100.Launcher.Data.Interfaces.ILauncherElement)new FavoriteElement { Description = d, NaturalOrder = 2 - i }).ToList();
        list.Sort(ElementSortOrder.Alphabetical);
        Assert.Equal("A b c", string.Join(" ", list));
        list.Sort(ElementSortOrder.Default);
        Assert.Equal("c A b", string.Join(" ", list));
    }
}
