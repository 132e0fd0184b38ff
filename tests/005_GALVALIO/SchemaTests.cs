using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

namespace GALVALIO.Tests
{
    // The columns of a container whose source joins several tables: the user picks the tables.
    public class SchemaTests
    {
        [Fact]
        public void FieldsOfTheChosenTableOfAJoinAreListed()
        {
            string file = Path.Combine(Path.GetTempPath(), "schema-" + Guid.NewGuid().ToString("N") + ".db");
            string cs = "Driver=SQLite3;Database=" + file;
            try
            {
                using (var cn = new OdbcConnection(cs))
                {
                    cn.Open();
                    foreach (string sql in new[] { "CREATE TABLE customer (id INTEGER PRIMARY KEY, name VARCHAR(50))", "CREATE TABLE orders (id INTEGER PRIMARY KEY, cust_id INTEGER, total FLOAT)" })
                        using (var cmd = new OdbcCommand(sql, cn)) cmd.ExecuteNonQuery();
                }
                var connection = new ADODB.Connection();
                connection.Open(cs);

                EventHandler idle = null;
                idle = (s, e) =>
                {
                    var frm = Application.OpenForms.OfType<frmPicker>().FirstOrDefault(f => f.Visible);
                    if (frm == null) return;
                    Application.Idle -= idle;
                    var list = (CheckedListBox)frm.List;
                    for (int i = 0; i < list.Items.Count; i++)
                        if (list.GetItemText(list.Items[i]) == "o") list.SetItemChecked(i, true);
                    frm.cmdOk.PerformClick();
                };
                Application.Idle += idle;

                var fields = modShema.GetFieldsII(ref connection, "customer c INNER JOIN orders o ON c.id = o.cust_id", modPLJoin.eContainerTypes.eJoin, 0, true);
                var names = new System.Collections.Generic.List<string>();
                fields.MoveFirst();
                while (!fields.EOF) { names.Add((string)fields.Fields["FQD_COLUMN_SOURCE"].Value); fields.MoveNext(); }
                Assert.Equal(new[] { "[o].[id]", "[o].[cust_id]", "[o].[total]" }, names);
                connection.Close();
            }
            finally { File.Delete(file); }
        }
    }
}
