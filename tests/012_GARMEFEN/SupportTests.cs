using System;
using System.Data.OleDb;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

namespace GARMEFEN.Tests
{
    [Collection("repository")]
    public class SupportTests
    {
        // A one-session SMTP listener on loopback that keeps the commands and the message it is given.
        sealed class SmtpListener
        {
            readonly TcpListener listener = new TcpListener(IPAddress.Loopback, 0);
            readonly Thread thread;
            public readonly StringBuilder Session = new StringBuilder();
            public int Port => ((IPEndPoint)listener.LocalEndpoint).Port;

            public SmtpListener()
            {
                listener.Start();
                thread = new Thread(() =>
                {
                    using (var client = listener.AcceptTcpClient())
                    using (var stream = client.GetStream())
                    using (var reader = new StreamReader(stream, Encoding.ASCII))
                    using (var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
                    {
                        writer.WriteLine("220 localhost");
                        bool data = false;
                        string line;
                        while ((line = reader.ReadLine()) != null)
                        {
                            Session.AppendLine(line);
                            if (data) { if (line == ".") { data = false; writer.WriteLine("250 queued"); } continue; }
                            string cmd = line.Length >= 4 ? line.Substring(0, 4).ToUpperInvariant() : line;
                            if (cmd == "DATA") { data = true; writer.WriteLine("354 go ahead"); }
                            else if (cmd == "QUIT") { writer.WriteLine("221 bye"); break; }
                            else writer.WriteLine("250 ok");
                        }
                    }
                    listener.Stop();
                }) { IsBackground = true };
                thread.Start();
            }

            public string Wait() { thread.Join(5000); return Session.ToString(); }
        }

        [Fact]
        public void MailIsSentToTheSmtpServerWithItsCopyAndAttachment()
        {
            var smtp = new SmtpListener();
            string attachment = Path.GetFullPath("balances.txt");
            File.WriteAllText(attachment, "closing balances");

            new CComm().SendMail(attachment, "127.0.0.1", smtp.Port, "reports@example.com", "Month end", "Attached.", "ann@example.com,bob@example.com", "audit@example.com");

            string session = smtp.Wait();
            Assert.Contains("MAIL FROM:<reports@example.com>", session);
            foreach (string to in new[] { "ann@example.com", "bob@example.com", "audit@example.com" })
                Assert.Contains("RCPT TO:<" + to + ">", session);
            Assert.Contains("Subject: Month end", session);
            Assert.Contains("balances.txt", session);
            File.Delete(attachment);
        }

        [Fact]
        public void DiagnosticChecksReportTheirOutcome()
        {
            using (var repo = new Repository())
            {
                string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
                Directory.CreateDirectory(folder);
                try
                {
                    Assert.True(new ALTestConnection("repository", repo.ConnectionString).RunTest());
                    var badConnection = new ALTestConnection("typed wrong", "Driver=SQLite3;Database");
                    Assert.False(badConnection.RunTest());
                    Assert.NotNull(badConnection.Exception);

                    Assert.True(new ALTestFolderWriteAccess(folder + Path.DirectorySeparatorChar).RunTest());
                    Assert.Empty(Directory.GetFiles(folder));
                    Assert.False(new ALTestFolderWriteAccess(Path.Combine(folder, "missing") + Path.DirectorySeparatorChar).RunTest());

                    // The dongle check stays in force: without the engine it fails.
                    Assert.False(new ALTestEvdaviaDongleValidity("Evdavia.Engine", 14).RunTest());
                }
                finally { Directory.Delete(folder, true); }
            }
        }

        static long SoftwarePackage(Repository repo)
        {
            repo.Exec("insert into connection_type (id, name, format) values (3, 'SQLite', 'Driver=SQLite3;Database=%CAT%;UID=%UID%;PWD=%PWD%')");
            var package = new ALSoftwarePackage(repo.ConnectionString) { Name = "Ledger 2024", Code = "LDG", GuidKey = "pkg-1", ConnectionTypeId = 3 };
            package.Save();
            return package.ID;
        }

        [Fact]
        public void WorkingSetBuildsItsConnectionStrings()
        {
            using (var repo = new Repository())
            {
                long package = SoftwarePackage(repo);
                string source = Path.GetFullPath("source-ledger.db");
                new ALWorkingSet(repo.ConnectionString) { Name = "FY2024", GuidKey = "ws-1", SoftwarePackageTypeId = package, DWConnectionTypeId = 3, AutoConnCatalog = source, AutoConnUser = "clerk", DataWarehouseServer = "SQL01", DataWarehouseCatalog = "AUD", DataWarehouseUser = "sa", DataWarehousePassword = "pw" }.Save();
                new ALWorkingSet(repo.ConnectionString) { Name = "FY2023", GuidKey = "ws-2", SoftwarePackageTypeId = package, DWConnectionTypeId = 3, DataWarehouseCatalog = "fy2023.mdb" }.Save();

                var ws = new ALWorkingSet(repo.ConnectionString).GetByNAme("FY2024");
                Assert.Equal("Driver={SQL Server};Server=SQL01;Database=AUD;Uid=sa;Pwd=pw;", ws.DWConnectString);
                Assert.StartsWith("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=fy2023.mdb;", new ALWorkingSet(repo.ConnectionString).GetByNAme("FY2023").DWConnectString);

                // The auto-connect string is given only for the call key; the working set's own test uses it.
                Assert.Equal("Invalid call key", Assert.ThrowsAny<Exception>(() => ws[""]).Message);
                File.Delete(source);
                ws.TestAutoConnect();
                Assert.True(File.Exists(source));
                File.Delete(source);
            }
        }

        [Fact]
        public void PackagesInAFolderAreImportedUnlessAlreadyStored()
        {
            using (var repo = new Repository())
            {
                SoftwarePackage(repo);
                string folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString());
                Directory.CreateDirectory(folder);
                try
                {
                    var stored = new ALSoftwarePackage(repo.ConnectionString).GetByGUID("pkg-1");
                    stored.PersistsToFile(Path.Combine(folder, "ledger.xml"));
                    new ALSoftwarePackage(repo.ConnectionString) { Name = "Ledger 2024 copy", Code = "LDG", GuidKey = "pkg-1" }.PersistsToFile(Path.Combine(folder, "renamed.xml"));
                    File.WriteAllText(Path.Combine(folder, "notes.txt"), "not a package");

                    // Both files name a stored package (by name, by GUID): nothing is added.
                    stored.LoadNewPackages(folder, "*.xml");
                    Assert.Equal(1L, Convert.ToInt64(repo.Scalar("select count(*) from software_package_type")));

                    // A new package is read into the program's own configuration database, which is Jet.
                    new ALSoftwarePackage(repo.ConnectionString) { Name = "Cube pack", Code = "CUB", GuidKey = "pkg-2" }.PersistsToFile(Path.Combine(folder, "cube.xml"));
                    var ex = Assert.ThrowsAny<Exception>(() => stored.LoadNewPackages(folder, "*.xml"));
                    Assert.EndsWith("cube.xml", ex.Message);
                }
                finally { Directory.Delete(folder, true); }
            }
        }

        [Fact]
        public void BalanceChecksNameTheColumnsThatDoNotNetToZero()
        {
            using (var repo = new Repository())
            {
                repo.Exec("insert into account_dim (account_code, account_type) values ('1000', 'BS'), ('2000', 'BS'), ('4000', 'IS')");
                repo.Exec("insert into general_ledger_fact (account_code, act_opening, act_per1) values ('1000', 100, 30), ('2000', -100, 0), ('4000', 0, -30.5)");
                var checks = new ALWorkingSetBalanceChecks(repo.ConnectionString);

                checks.TrialBalanceAssertAllOkay();
                Assert.Equal(-0.5, checks.TotalBalanceTB("act_per1"));
                Assert.Equal(30.0, checks.TotalBalanceBS("act_per1"));
                Assert.Equal("The fields act_per1,  failed the Balance Sheet Check", Assert.ThrowsAny<Exception>(() => checks.BalanceSheetAssertAllOkay()).Message);
                Assert.False(new ALWorkingSetBalanceChecks(repo.ConnectionString, 0.4).TrialBalanceOkay("act_per1"));
            }
        }

        [Fact]
        public void ParameterValuesAreCheckedAgainstTheColumnType()
        {
            Assert.Equal(true, modAdmin.IsCorrectType("2024-01-31", OleDbType.DBDate));
            Assert.Equal("20240131", modAdmin.IsCorrectType("2024-01-31", OleDbType.DBDate, true, "yyyyMMdd"));
            Assert.Equal(true, modAdmin.IsCorrectType("1200", OleDbType.SmallInt));
            Assert.Equal(false, modAdmin.IsCorrectType("40000", OleDbType.SmallInt));
            Assert.Equal(false, modAdmin.IsCorrectType("300", OleDbType.UnsignedTinyInt));
        }

        [Fact]
        public void APackageWithAUserVariableAsksForItsEntry()
        {
            using (var repo = new Repository())
            {
                var package = new ALSoftwarePackage(repo.ConnectionString) { DeriveVariable1 = "USERVAR||Year" };
                Assert.True(package.RequiresUserVariableEntry);
                package.DeriveVariable1 = "Year";
                Assert.False(package.RequiresUserVariableEntry);
            }
        }
    }
}
