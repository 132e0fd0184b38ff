using System;
using System.Data.Odbc;
using System.IO;

namespace ObvoLor.Tests
{
    // A fresh SQLite repository built from the schema file, reached through the SQLite ODBC driver.
    public sealed class Repository : IDisposable
    {
        public string File { get; } = Path.Combine(Path.GetTempPath(), "repo-" + Guid.NewGuid().ToString("N") + ".db");
        public string ConnectionString => "Driver=SQLite3;Database=" + File;

        public Repository()
        {
            string schema = System.IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "repository.sql"));
            using (var cn = new OdbcConnection(ConnectionString))
            {
                cn.Open();
                foreach (string stmt in schema.Split(';'))
                {
                    string sql = string.Join("\n", Array.FindAll(stmt.Split('\n'), l => !l.TrimStart().StartsWith("--"))).Trim();
                    if (sql.Length == 0) continue;
                    using (var cmd = new OdbcCommand(sql, cn)) cmd.ExecuteNonQuery();
                }
            }
        }

        public object Scalar(string sql)
        {
            using (var cn = new OdbcConnection(ConnectionString))
            {
                cn.Open();
                using (var cmd = new OdbcCommand(sql, cn)) return cmd.ExecuteScalar();
            }
        }

        public void Dispose() { try { System.IO.File.Delete(File); } catch { } }
    }
}
