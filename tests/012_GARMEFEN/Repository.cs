using System;
using System.Data.Odbc;
using System.IO;

namespace GARMEFEN.Tests
{
    // A fresh SQLite repository, built from the schema, at the file the test configuration names.
    public sealed class Repository : IDisposable
    {
        public string File { get; } = Path.GetFullPath("garmefen-tests.db");
        public string ConnectionString => "Driver=SQLite3;Database=" + File;

        public Repository()
        {
            System.IO.File.Delete(File);
            using (var cn = new OdbcConnection(ConnectionString))
            {
                cn.Open();
                foreach (string stmt in System.IO.File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "repository.sql")).Split(';'))
                {
                    string sql = string.Join("\n", Array.FindAll(stmt.Split('\n'), l => !l.TrimStart().StartsWith("--"))).Trim();
                    if (sql.Length > 0) Exec(cn, sql);
                }
            }
        }

        static void Exec(OdbcConnection cn, string sql)
        {
            using (var cmd = new OdbcCommand(sql, cn)) cmd.ExecuteNonQuery();
        }

        public void Exec(string sql)
        {
            using (var cn = new OdbcConnection(ConnectionString)) { cn.Open(); Exec(cn, sql); }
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
