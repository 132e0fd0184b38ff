using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using BISignOn;
using Evdavia.NET.Integration.SDK;
using FENVELIN.Tests;
using Xunit;

namespace BISignOn.Tests
{
    // The partner integrator named by LOAD.INI sits beside these tests and keeps its repository
    // (evdavia.svd) in the same folder; a script named as the module exe records its command line.
    [Collection("repository")]
    public class SignOnTests : IDisposable
    {
        static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/');
        static readonly string Launched = Path.Combine(Folder, "launched.txt");
        readonly Repository repo = new Repository();
        readonly Repository books = new Repository();

        public SignOnTests()
        {
            string svd = Path.Combine(Folder, "evdavia.svd");
            File.Copy(repo.File, svd, true);
            var data = new FENVELIN.CData("Driver=SQLite3;Database=" + svd);
            data.ExecTransaction("update connection_type set format = 'Driver=SQLite3;Database=%CAT%;NoCreat=1' where id = 4");
            data.ExecTransaction("update master set security_on = 1");
            foreach (string exe in new[] { "BICore.exe", "SM/EldaTra.exe" })
            {
                string path = Path.Combine(Folder, exe);
                Directory.CreateDirectory(Path.GetDirectoryName(path));
                File.WriteAllText(path, "#!/bin/sh\nprintf '%s\\n' \"$0 $*\" >> '" + Launched + "'\n");
                Process.Start("chmod", "+x '" + path + "'").WaitForExit();
            }
            File.Delete(Launched);
            Properties.Settings.Default.Reset();
        }

        public void Dispose() { repo.Dispose(); books.Dispose(); }

        static T Field<T>(object o, string name) => (T)o.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(o);

        static frmSignOn Shown(frmSignOn.eLaunchMode mode)
        {
            var integrator = new Integrator();
            integrator.LoadLicenseIntegrationLibrary();
            var form = new frmSignOn(integrator, mode, true);
            form.Show();
            Application.DoEvents();
            return form;
        }

        // Presses OK; a message box it shows is closed, and its title given back.
        static string PressOK(frmSignOn form)
        {
            string title = null;
            var timer = new System.Windows.Forms.Timer { Interval = 200 };
            timer.Tick += (s, e) =>
            {
                foreach (Form open in Application.OpenForms)
                    if (open != form) { title = open.Text; timer.Stop(); open.Close(); break; }
            };
            timer.Start();
            typeof(frmSignOn).GetMethod("OKClicked", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
            timer.Stop();
            return title;
        }

        static string WaitForLaunch()
        {
            for (int i = 0; i < 50 && (!File.Exists(Launched) || new FileInfo(Launched).Length == 0); i++) Thread.Sleep(100);
            return File.Exists(Launched) ? File.ReadAllText(Launched) : "";
        }

        static void Enter(frmSignOn form, string user, string password, string catalog)
        {
            var app = Field<IXTABEX.ucDBConnection>(form, "appConn");
            if (user != null)
            {
                app.UserID = user;
                app.Password = password;
            }
            Field<IXTABEX.ucDBConnection>(form, "dbConn").Catalog = catalog;
        }

        [Fact]
        public void SigningOnStartsTheModuleAndKeepsTheCredentials()
        {
            frmSignOn form = Shown(frmSignOn.eLaunchMode.eReportManager);
            Enter(form, "ann", "pw1", books.File);

            Assert.Null(PressOK(form));

            string command = WaitForLaunch();
            Assert.Contains("BICore.exe RMNG -Iann -E", command);
            Assert.Contains("{TENANT_CODE=DEFAULT}", command);
            Assert.Contains("{_privateDBCATALOG=" + books.File.Replace("-", "[__]") + "}", command);
            Assert.StartsWith("ENCRYPT:", Properties.Settings.Default.AppPassword);

            frmSignOn again = Shown(frmSignOn.eLaunchMode.eReportManager);
            Assert.Equal("ann", Field<IXTABEX.ucDBConnection>(again, "appConn").UserID);
            Assert.Equal("pw1", Field<IXTABEX.ucDBConnection>(again, "appConn").Password);
            again.Close();
        }

        // A sign-on to the repository as the schema file makes it, the partner's books named as a
        // data source; the command line the module got comes back.
        string SignOnToAFreshRepository()
        {
            File.Copy(repo.File, Path.Combine(Folder, "evdavia.svd"), true);
            File.WriteAllText(Path.Combine(Folder, "odbc.ini"), "[books]\nDriver=SQLite3\nDatabase=" + books.File + "\n");
            Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(Folder, "odbc.ini"));
            frmSignOn form = Shown(frmSignOn.eLaunchMode.eReportManager);
            Enter(form, null, null, "books");
            Assert.Null(PressOK(form));
            return WaitForLaunch();
        }

        [Fact]
        public void AFreshRepositorySignsOnAndStartsTheCoreFromItsFolder()
        {
            Assert.StartsWith(Folder + "/BICore.exe RMNG -INO_USER -J{TENANT_CODE=DEFAULT}{DBTYPE=4}", SignOnToAFreshRepository());
        }

        [Fact]
        public void TheSignOnStartsAgainWithWhatItKept()
        {
            SignOnToAFreshRepository();
            Properties.Settings.Default.Reload();
            Assert.True(Convert.ToBoolean(Properties.Settings.Default.AppSavePassword));
            frmSignOn again = Shown(frmSignOn.eLaunchMode.eReportManager);
            Assert.Equal("books", Field<IXTABEX.ucDBConnection>(again, "dbConn").Catalog);
            Assert.True(Field<CheckBox>(again, "chkSaveAppDetails").Checked);
            again.Close();
        }

        [Fact]
        public void AWrongDatabaseIsReportedAndNothingStarts()
        {
            frmSignOn form = Shown(frmSignOn.eLaunchMode.eReportManager);
            Enter(form, "ann", "pw1", Path.Combine(Folder, "nosuch.db"));

            Assert.Equal("Failed connecting to database", PressOK(form));
            Assert.True(form.Visible);
            Assert.False(File.Exists(Launched));
            Assert.Equal("", Properties.Settings.Default.AppUSer);
            form.Close();
        }

        [Fact]
        public void SecurityManagerGetsTheRepositoryOnItsCommandLine()
        {
            frmSignOn form = Shown(frmSignOn.eLaunchMode.eSecurityManager);
            Enter(form, null, null, books.File);

            Assert.Null(PressOK(form));
            Assert.Contains("EldaTra.exe -REPOS=" + Folder + "\\evdavia.svd -APP=BICORE -TENANTCODE=DEFAULT -CULTURE=en -CHNGPSWD=1", WaitForLaunch());
        }

        [Theory]
        [InlineData(frmSignOn.eLaunchMode.eReportManager, "", "pw1", "Evdavia")]
        [InlineData(frmSignOn.eLaunchMode.eAdminTool, "ann", "pw1", "No license")]
        public void AMissingUserOrLicenceStopsTheLaunch(frmSignOn.eLaunchMode mode, string user, string password, string title)
        {
            frmSignOn form = Shown(mode);
            Enter(form, user, password, books.File);

            Assert.StartsWith(title, PressOK(form));
            Thread.Sleep(500);
            Assert.False(File.Exists(Launched));
            form.Close();
        }

        [Theory]
        [InlineData("Failed\r\nFailed", "Failed")]
        [InlineData("Failed once", "Failed once")]
        [InlineData("abc", "abc")]
        public void RepeatedConnectErrorIsShownOnce(string error, string shown)
        {
            var form = (frmSignOn)System.Runtime.Serialization.FormatterServices.GetUninitializedObject(typeof(frmSignOn));
            Assert.Equal(shown, typeof(frmSignOn).GetMethod("RemoveDuplicateText", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { error }));
        }
    }
}
