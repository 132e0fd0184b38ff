using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using IXTABEX;
using Xunit;

namespace IXTABEX.Tests
{
    public class PanelTests
    {
        [Fact]
        public void ConnectionPanelGivesAConnectionStringThatOpens()
        {
            string db = Path.Combine(Path.GetTempPath(), "conn_" + Guid.NewGuid().ToString("N") + ".db");
            try
            {
                using (var form = new Form())
                {
                    var panel = new ucDBConnection { Width = 300 };
                    form.Controls.Add(panel);
                    panel.ServerAddMethod = DBAddFlagsEnum.FileAdd;
                    panel.CatalogAddMethod = DBAddFlagsEnum.TextAdd;
                    Assert.IsType<RALVORIX.ucALFileBrowseTo>(panel.Controls.OfType<RALVORIX.ucALFileBrowseTo>().Single());
                    panel.Server = db;
                    panel.UserID = "admin";
                    panel.Password = "pw";
                    string conn = "Driver=SQLite3;Database=" + panel.Server + ";UID=" + panel.UserID + ";PWD=" + panel.Password;
                    using (var c = new OdbcConnection(conn))
                    {
                        c.Open();
                        Assert.Equal(System.Data.ConnectionState.Open, c.State);
                    }
                }
            }
            finally { File.Delete(db); }
        }

        [Fact]
        public void CompressFileZipsBesideTheSource()
        {
            string src = Path.Combine(Path.GetTempPath(), "rep_" + Guid.NewGuid().ToString("N") + ".txt");
            File.WriteAllText(src, "one\ntwo\n");
            string zip = CCompression.CompressFile(src);
            try
            {
                Assert.Equal(Path.ChangeExtension(src, ".zip"), zip);
                using (var z = Ionic.Zip.ZipFile.Read(zip))
                    Assert.Equal(Path.GetFileName(src), z.Entries.Single().FileName);
            }
            finally { File.Delete(src); File.Delete(zip); }
        }

        [Fact]
        public void CompressFileKeepsAZipSource()
        {
            string src = Path.Combine(Path.GetTempPath(), "rep_" + Guid.NewGuid().ToString("N") + ".zip");
            File.WriteAllText(src, "already packed");
            string zip = null;
            try
            {
                zip = CCompression.CompressFile(src);
                Assert.Equal("already packed", File.ReadAllText(src));
                using (var z = Ionic.Zip.ZipFile.Read(zip))
                    Assert.Equal(Path.GetFileName(src), z.Entries.Single().FileName);
            }
            finally { File.Delete(src); if (zip != null) File.Delete(zip); }
        }
    }
}
