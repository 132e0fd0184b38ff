// Stands in for VistaDB, the SQL planner's (ALUNISQL) worker database: the engine's direct data
// access (DDA) that makes a database file, and the ADO.NET connection, command and data adapter
// over it. The file is a SQLite database, reached the way the SQL Server Compact stand-in reaches
// its .sdf file; a backslash path names the same file here.
using System;
using System.Data.SqlServerCe;
using System.IO;

namespace VistaDB.DDA
{
    public interface IVistaDBDDA : IDisposable
    {
        void CreateDatabase(string fileName, bool stayExclusive, string encryptionPhrase, int pageSize, int lcid, bool caseSensitive);
    }

    public class VistaDBEngine : IVistaDBDDA
    {
        public static readonly VistaDBEngine Connections = new VistaDBEngine();

        public IVistaDBDDA OpenDDA() { return new VistaDBEngine(); }

        public void CreateDatabase(string fileName, bool stayExclusive, string encryptionPhrase, int pageSize, int lcid, bool caseSensitive)
        {
            using (var engine = new SqlCeEngine("Data Source='" + Provider.VistaDBConnection.LocalPath(fileName) + "'")) { engine.CreateDatabase(); }
        }

        public void Dispose() { }
    }
}

namespace VistaDB.Provider
{
    public class VistaDBConnection : SqlCeConnection
    {
        internal static string LocalPath(string path) { return path.Replace('\\', Path.DirectorySeparatorChar); }

        public override string ConnectionString
        {
            get { return base.ConnectionString; }
            set { base.ConnectionString = value == null ? null : LocalPath(value); }
        }

        protected override System.Data.Common.DbCommand CreateDbCommand() { return new VistaDBCommand { Connection = this }; }
    }

    public class VistaDBCommand : SqlCeCommand { }

    public class VistaDBDataAdapter : SqlCeDataAdapter
    {
        public VistaDBDataAdapter(VistaDBCommand selectCommand) : base(selectCommand) { }
    }
}
