using System;
using System.Data;
using System.Reflection;

namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// Names the column of the current row that fills a property, and its type.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    internal class MetaDataFieldAttribute : Attribute
    {
        public string FieldName { get; private set; }
        public Type FieldType { get; private set; }
        public bool Updatable { get; private set; }
        public bool IsKey { get; private set; }

        public MetaDataFieldAttribute(string fieldName, Type fieldType, bool updatable = false, bool isKey = false)
        {
            FieldName = fieldName;
            FieldType = fieldType;
            Updatable = updatable;
            IsKey = isKey;
        }
    }

    /// <summary>
    /// Base of the metadata classes: a cursor over the rows of a repository query (SetData). The
    /// current row fills the properties marked with MetaDataField; a null column leaves its
    /// property as it was.
    /// </summary>
    public abstract class MetadataBase
    {
        internal GData _GData;
        private DataTable _rows;
        private int _position;

        protected MetadataBase(string svdConnectionString)
        {
            SVDConnectionString = svdConnectionString;
            _GData = new GData(svdConnectionString);
        }

        internal abstract string DBTableName { get; }

        internal string SVDConnectionString { get; private set; }

        internal DataRow DataRow { get { return _rows.Rows[_position]; } }

        public int Count { get { return _rows.Rows.Count; } }

        public bool IsLast { get { return _position >= Count - 1; } }

        internal void SetData(string SQL)
        {
            _rows = _GData.GetDataTable(SQL);
            MoveFirst();
        }

        internal void SetData(DataRow dr)
        {
            _rows = dr.Table.Clone();
            _rows.ImportRow(dr);
            MoveFirst();
        }

        public void MoveFirst()
        {
            _position = 0;
            FillProperties();
        }

        public void MoveNext()
        {
            _position++;
            FillProperties();
        }

        private void FillProperties()
        {
            if (_position >= Count) return;
            foreach (PropertyInfo prop in GetType().GetProperties())
            {
                foreach (MetaDataFieldAttribute field in prop.GetCustomAttributes(typeof(MetaDataFieldAttribute), true))
                {
                    if (_rows.Columns.Contains(field.FieldName) && !(DataRow[field.FieldName] is DBNull))
                    {
                        prop.SetValue(this, Convert.ChangeType(DataRow[field.FieldName], field.FieldType), null);
                    }
                }
            }
        }
    }

    /// <summary>
    /// Runs queries on one database through the data layer.
    /// </summary>
    internal class GData
    {
        private string _connectionString;

        internal GData(string connectionString)
        {
            _connectionString = connectionString;
        }

        internal DataTable GetDataTable(string SQL)
        {
            return new FENVELIN.CData(_connectionString).GetDataTable(SQL);
        }

        /// <summary>
        /// The values are passed as parameters for the ? marks of the statement.
        /// </summary>
        internal DataTable GetDataTable(string SQL, params object[] values)
        {
            var data = new FENVELIN.CData(_connectionString);
            try
            {
                data.Connection.Open();
                var cmd = data.Connection.CreateCommand();
                cmd.CommandText = SQL;
                foreach (object value in values)
                {
                    var par = cmd.CreateParameter();
                    par.Value = value;
                    cmd.Parameters.Add(par);
                }
                var dt = new DataTable();
                using (var reader = cmd.ExecuteReader()) dt.Load(reader);
                return dt;
            }
            finally { data.DisConnect(); }
        }

        internal object GetDataValue(string SQL)
        {
            var data = new FENVELIN.CData(_connectionString);
            try { return data.ExecuteScalar(SQL); }
            finally { data.DisConnect(); }
        }
    }
}
