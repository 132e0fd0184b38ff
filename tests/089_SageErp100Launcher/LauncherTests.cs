using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher;
using Xunit;

public class LauncherTests
{
    // The launcher started as the interpreter starts it, with the level saved in the user's
    // launcher.json set to errors only; the ERP's menu files are absent here, and each is logged
    // as an error.
    [Fact]
    public void LogWrittenInTheUserFolderAtTheSavedLevel()
    {
        string home = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
        string user = Directory.CreateDirectory(Path.Combine(home, Path.GetFileName(PathingUtils.User))).FullName;
        File.WriteAllText(Path.Combine(user, "launcher.json"), "{\"LoggingLevel\":3}");
        var start = new ProcessStartInfo("mono", "Sage.Erp100.Launcher.exe 1")
        {
            WorkingDirectory = Path.GetDirectoryName(typeof(MainForm).Assembly.Location), UseShellExecute = false
        };
        start.EnvironmentVariables["HOME"] = home;
        string log = string.Empty;
        using (var launcher = Process.Start(start))
        {
            for (int i = 0; i < 300 && !log.Contains("ERROR"); i++)
            {
                Thread.Sleep(100);
                foreach (var file in Directory.GetFiles(user, "*.log"))
                    using (var reader = new StreamReader(new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
                        log = reader.ReadToEnd();
            }
            launcher.Kill();
        }
        Directory.Delete(home, true);
        Assert.Contains("ERROR Sage.Erp100.Launcher.MainForm - Exception in LoadElementFile(mnufile.txt)", log);
        Assert.DoesNotContain("INFO", log);
    }

    [Fact]
    public void AboutBoxOpens()
    {
        using (var about = new AboutForm(null))
        {
            about.Show();
            Application.DoEvents();
            var product = (ListBoxControl)typeof(AboutForm).GetField("lbProduct", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(about);
            Assert.Equal("Northwind Systems Ltd.", product.Items[1]);
            Assert.True(about.Visible);
        }
    }
}
