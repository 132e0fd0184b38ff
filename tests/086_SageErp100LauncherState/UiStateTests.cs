using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.State;
using Xunit;

public class UiStateTests
{
    [Fact]
    public void StateSavedToLauncherJsonIsRestored()
    {
        var file = Path.Combine(PathingUtils.User, UiStateDefaults.FileName);
        var kept = File.Exists(file) ? File.ReadAllText(file) : null;
        try
        {
            var state = new UiState { SkinName = "Sage 2016", AlphaSortMenus = true, NavWidth = 300, ToolBarMode = true, WebAddressIndex = 1, WebAddresses = new List<string> { "a.html", "b.html" } };
            state.FavoriteGroup.Visible = false;
            // The launcher closed while minimized opens normal again.
            state.AppState.Save(new Form { WindowState = FormWindowState.Minimized });
            state.Save();

            var back = new UiState(true);
            Assert.Equal("Sage 2016", back.SkinName);
            Assert.True(back.AlphaSortMenus && back.ToolBarMode);
            Assert.Equal(300, back.NavWidth);
            Assert.Equal(new[] { "a.html", "b.html" }, back.WebAddresses);
            Assert.False(back.FavoriteGroup.Visible);
            Assert.Equal(2, back.FavoriteGroup.Index);
            var launcher = new Form();
            back.AppState.Load(launcher);
            Assert.Equal(FormWindowState.Normal, launcher.WindowState);

            // Non-subscription mode reads the same file but keeps its own skin and sorting.
            var restricted = new UiState(true, true);
            Assert.Equal(UiStateDefaults.SkinName, restricted.SkinName);
            Assert.False(restricted.AlphaSortMenus);

            // An empty file keeps the defaults.
            File.WriteAllText(file, "");
            Assert.Equal(230, new UiState(true).NavWidth);
        }
        finally
        {
            if (kept == null) File.Delete(file); else File.WriteAllText(file, kept);
        }
    }
}
