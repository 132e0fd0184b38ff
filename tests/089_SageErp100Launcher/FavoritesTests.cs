using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using DevExpress.XtraNavBar;
using Newtonsoft.Json;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Import;
using Sage.Erp100.Native;
using Xunit;

/// <summary>
/// The launcher window as the interpreter starts it; the test plays the interpreter (its window
/// and messages) and the user (the menu commands of the favorites pane).
/// </summary>
public class FavoritesTests : IDisposable
{
    private readonly Form _interpreter = new Form();
    private readonly string _server = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    private readonly string _userFavorites = Path.Combine(PathingUtils.User, MenuFile.Favorites);
    private readonly string _kept;
    private readonly string _keptServer = PathingUtils.Server;
    private readonly string _userFolder = Path.Combine(PathingUtils.Launcher, "USERS");
    private readonly MainForm _launcher;

    public FavoritesTests()
    {
        _kept = File.Exists(_userFavorites) ? File.ReadAllText(_userFavorites) : null;
        File.Delete(_userFavorites);
        Directory.CreateDirectory(_server);
        File.WriteAllLines(Path.Combine(PathingUtils.Launcher, MenuFile.Module), new[]
        {
            "module=Accounts Receivable;1", "menu=Main", "Customer Maintenance;0000100001;G", "Invoice Data Entry;0000100002;G"
        });
        CommandHandler.SetCommandLine(new[] { _interpreter.Handle.ToString() });
        _launcher = new MainForm();
        _launcher.Show();
        Application.DoEvents();
        // The interpreter names the server path, which loads the favorites.
        Send(107, new IntPtr(NativeMethods.GlobalAddAtom(_server)));
    }

    public void Dispose()
    {
        _launcher.Dispose();
        _interpreter.Dispose();
        if (_kept == null) File.Delete(_userFavorites); else File.WriteAllText(_userFavorites, _kept);
        Directory.Delete(_server, true);
        if (Directory.Exists(_userFolder)) Directory.Delete(_userFolder, true);
        PathingUtils.Server = _keptServer;
    }

    private void Send(int code, IntPtr value) =>
        NativeMethods.SendMessage(_launcher.Handle, (uint)CommandMessages.WmProvidex, new IntPtr(code), value);

    private object Field(string name) =>
        typeof(MainForm).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(_launcher);

    private void Click(string handler, NavBarItemLink popupLink = null)
    {
        typeof(MainForm).GetField("_popupLink", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(_launcher, popupLink);
        typeof(MainForm).GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic).Invoke(_launcher, new object[] { null, null });
    }

    private void Rename(string text)
    {
        var form = (RenameForm)Field("_rename");
        ((TextEdit)typeof(RenameForm).GetField("renameEdit", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form)).Text = text;
        typeof(RenameForm).GetMethod("RenameEditKeyDown", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(form, new object[] { null, new KeyEventArgs(Keys.Return) });
    }

    private NavBarGroup Favorites => (NavBarGroup)Field("nbgFavorites");

    private NavBarItemLink Link(string caption) => Favorites.ItemLinks.Cast<NavBarItemLink>().Single(l => l.Caption == caption);

    private NavBarItemLink Task(string caption) =>
        ((NavBarControl)Field("navChild")).Groups.SelectMany(g => g.ItemLinks.Cast<NavBarItemLink>()).First(l => l.Caption == caption);

    private static List<FavoriteElement> Read(string file) =>
        JsonConvert.DeserializeObject<List<FavoriteElement>>(File.ReadAllText(file),
            new JsonSerializerSettings { TypeNameHandling = TypeNameHandling.Auto, SerializationBinder = new ElementSerializer(typeof(FavoriteElement)) });

    [Fact]
    public void FavoriteAddedRenamedFiledDeletedSavedAndReadBack()
    {
        // A new folder, renamed at once.
        Click("AddFolderItemClick");
        Rename("Daily");
        var folder = Link("Daily");

        // Opened, it takes two tasks; one is renamed and the other deleted.
        typeof(MainForm).GetMethod("NavItemInvoke", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(_launcher, new object[] { null, new NavBarLinkEventArgs(folder) });
        Assert.Equal("Favorites [Daily]", Favorites.Caption);
        Click("AddFavoriteItemClick", Task("Customer Maintenance"));
        Click("AddFavoriteItemClick", Task("Invoice Data Entry"));
        // An empty name is refused.
        Click("RenameItemClick", Link("Customer Maintenance"));
        Rename("");
        Click("RenameItemClick", Link("Customer Maintenance"));
        Rename("Customers");
        Click("DeleteItemClick", Link("Invoice Data Entry"));

        // The interpreter asks for a save, then for a reload.
        Send(302, IntPtr.Zero);
        var saved = Read(_userFavorites);
        Assert.Equal(Read(Path.Combine(_server, "favorites", NativeMethods.GetUserNameEx(NativeMethods.ExtendedNameFormat.SamCompatible), MenuFile.Favorites)).Count, saved.Count);
        var daily = saved.Single();
        Assert.Equal(ElementType.FavoriteGroup, daily.ElementType);
        var task = daily.Children.Single(c => c.ElementType == ElementType.Task);
        Assert.Equal(new[] { "Customers", "0000100001" }, new[] { task.Description, task.TaskCommand });

        Send(303, IntPtr.Zero);
        Assert.Equal("Favorites", Favorites.Caption);
        Assert.Equal(new[] { "Public Favorites...", "Separator", "Daily" }, Favorites.ItemLinks.Cast<NavBarItemLink>().Select(l => l.Caption));
    }

    [Fact]
    public void AReloadFromTheInterpreterListsTheModulesOfTheNewMenuFile()
    {
        File.WriteAllLines(Path.Combine(PathingUtils.Launcher, MenuFile.Module), new[]
        {
            "module=Accounts Receivable;1", "menu=Main", "Customer Maintenance;0000100001;G",
            "module=General Ledger;2", "menu=Main", "Account Maintenance;0000200001;G"
        });

        Send(CommandMessageParams.Reload, IntPtr.Zero);

        Assert.Equal(new[] { "Accounts Receivable", "General Ledger" },
            ((NavBarGroup)Field("nbgModules")).ItemLinks.Cast<NavBarItemLink>().Select(l => l.Caption));
    }

    [Fact]
    public void ImportedTasksAndButtonsReachTheLauncher()
    {
        var ansi = Encoding.GetEncoding(1252);
        PathingUtils.Server = _server;
        Directory.CreateDirectory(Path.Combine(_server, "MAS_SYSTEM"));
        File.WriteAllLines(Path.Combine(_server, "MAS_SYSTEM", "mnutaskp.ini"), new[]
        {
            "[Reports]", "\u00ff=20240101", "Aging Report=#A0000100010;23", "Shell Link=@/not/allowed/in/public.lnk"
        }, ansi);
        var user = Directory.CreateDirectory(Path.Combine(_userFolder, Environment.UserName)).FullName;
        File.WriteAllLines(Path.Combine(user, "mnutasks.ini"), new[]
        {
            "[Relev\u00e9s]", "Customer Maintenance=#A0000100001", "Empty=#", "Missing=@/no/such/file.lnk"
        }, ansi);
        File.WriteAllLines(Path.Combine(user, "mnucbtn.txt"), new[]
        {
            "Invoices;TASK;A0000100002;25", "too short", "Guide;FILE;/help/guide.html", "Other;MACRO;x"
        });

        // A favorite already there is kept in front of the import.
        Click("AddFavoriteItemClick", Task("Invoice Data Entry"));
        using (var import = new ImportForm())
        {
            import.Show();
            var button = (Button)typeof(ImportForm).GetField("btnImport", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(import);
            Assert.True(button.Enabled);
            button.PerformClick();
        }

        Assert.False(File.Exists(Path.Combine(PathingUtils.User, MenuFile.FavoritesImport)));
        var saved = Read(_userFavorites);
        Assert.Equal(new[] { "Invoice Data Entry", null, "Custom Buttons", null, "Reports", null, "Relev\u00e9s" }, saved.Select(f => f.Description));
        Assert.Equal(new[] { "Invoices", "Guide" }, saved[2].Children.Select(c => c.Description));
        Assert.Equal(new[] { "100002", "/help/guide.html" }, saved[2].Children.Select(c => c.TaskCommand));
        Assert.Equal("Aging Report", saved[4].Children.Single().Description);
        Assert.Equal(ElementType.Program, saved[2].Children[1].ElementType);
        Assert.Equal("100001", saved[6].Children.Single().TaskCommand);
        Assert.Equal(new[] { "Public Favorites...", "Separator", "Invoice Data Entry", "Separator", "Custom Buttons", "Separator", "Reports", "Separator", "Relev\u00e9s" },
            Favorites.ItemLinks.Cast<NavBarItemLink>().Select(l => l.Caption));
    }
}
