using System;
using System.Data;

namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// The data connection of a report: the connection_info row of its container, with the format
    /// and SQL dialect of its connection_type. A tenant with its own database (tenant_conn_cache)
    /// gets that server, catalog and login in place of the stored ones.
    /// </summary>
    public class Connection : MetadataBase
    {
        internal override string DBTableName { get { return "connection_info"; } }

        internal Connection(string svdConnectionString, int reportID, string tenantCode)
            : base(svdConnectionString)
        {
            SetData("select connection_info.*, connection_type.format, connection_type.sql_standard_id, connection_type.date_format, connection_type.datetime_delimeter, connection_type.distinct_support from ((report_entity inner join [container] on [container].id = report_entity.entity_id) inner join connection_info on connection_info.id = [container].connection_info_id) inner join connection_type on connection_type.id = connection_info.connection_type_id where report_entity_type_id = 1 and report_id = " + reportID);
            if (!string.IsNullOrEmpty(tenantCode))
            {
                DataTable tenantDB = _GData.GetDataTable("select tenant_conn_cache.* from tenant_conn_cache inner join tenant on tenant.id = tenant_conn_cache.tenant_id where tenant.code = ? and tenant_conn_cache.conn_type_id = ?", tenantCode, ConnectionTypeID);
                if (tenantDB.Rows.Count > 0)
                {
                    Server = tenantDB.Rows[0]["db_server"].ToString();
                    Catalog = tenantDB.Rows[0]["db_catalog"].ToString();
                    UserName = tenantDB.Rows[0]["db_uid"].ToString();
                    Password = tenantDB.Rows[0]["db_pswd"].ToString();
                }
            }
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID { get; set; }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("connection_type_id", typeof(int), true)]
        public int ConnectionTypeID { get; set; }

        [MetaDataField("server", typeof(string), true)]
        public string Server { get; set; }

        [MetaDataField("catalog", typeof(string), true)]
        public string Catalog { get; set; }

        [MetaDataField("uid", typeof(string), true)]
        public string UserName { get; set; }

        [MetaDataField("pwd", typeof(string), true)]
        public string Password { get; set; }

        [MetaDataField("format", typeof(string))]
        public string Format { get; set; }

        [MetaDataField("sql_standard_id", typeof(int))]
        public int SQLStandardID { get; set; }

        [MetaDataField("date_format", typeof(string))]
        public string DateFormat { get; set; }

        [MetaDataField("datetime_delimeter", typeof(string))]
        public string DateDelimiter { get; set; }

        /// <summary>
        /// A connection type that does not say is taken to support DISTINCT.
        /// </summary>
        [MetaDataField("distinct_support", typeof(bool))]
        public bool SupportsDistinct { get; set; } = true;

        /// <summary>
        /// The connection type's format with %SERVER%, %CAT%, %UID% and %PWD% filled in.
        /// </summary>
        public string ConnectionString
        {
            get { return Format.Replace("%SERVER%", Server).Replace("%CAT%", Catalog).Replace("%UID%", UserName).Replace("%PWD%", Password); }
        }

        /// <summary>
        /// Styles 0 and 6 bracket names, styles 2, 4, 5 and 7 double-quote them, the others leave
        /// them bare.
        /// </summary>
        public string GetFieldNameDelimited(string name)
        {
            switch (SQLStandardID)
            {
                case 0:
                case 6:
                    return "[" + name + "]";
                case 2:
                case 4:
                case 5:
                case 7:
                    return "\"" + name + "\"";
                default:
                    return name;
            }
        }

        public string GetTableNameDelimited(string name)
        {
            return GetFieldNameDelimited(name);
        }

        public string GetStringValueDelimited(string value)
        {
            return "'" + value.Replace("'", "''") + "'";
        }

        /// <summary>
        /// Numbers and booleans stay as written, dates follow the connection type's date mask and
        /// delimiter (by default the ODBC form {d 'YYYY-MM-DD'}), anything else becomes a string
        /// literal.
        /// </summary>
        public string GetValueSQLStatementPrepared(string value, int adoDataType)
        {
            switch ((ADODB.DataTypeEnum)adoDataType)
            {
                case ADODB.DataTypeEnum.adSmallInt:
                case ADODB.DataTypeEnum.adInteger:
                case ADODB.DataTypeEnum.adSingle:
                case ADODB.DataTypeEnum.adDouble:
                case ADODB.DataTypeEnum.adCurrency:
                case ADODB.DataTypeEnum.adBoolean:
                case ADODB.DataTypeEnum.adDecimal:
                case ADODB.DataTypeEnum.adTinyInt:
                case ADODB.DataTypeEnum.adUnsignedTinyInt:
                case ADODB.DataTypeEnum.adUnsignedSmallInt:
                case ADODB.DataTypeEnum.adUnsignedInt:
                case ADODB.DataTypeEnum.adBigInt:
                case ADODB.DataTypeEnum.adUnsignedBigInt:
                case ADODB.DataTypeEnum.adNumeric:
                case ADODB.DataTypeEnum.adVarNumeric:
                    return value;
                case ADODB.DataTypeEnum.adDate:
                case ADODB.DataTypeEnum.adDBDate:
                case ADODB.DataTypeEnum.adDBTime:
                case ADODB.DataTypeEnum.adDBTimeStamp:
                    DateTime dt = Convert.ToDateTime(value);
                    string mask = string.IsNullOrEmpty(DateFormat) || DateFormat.Trim() == "" ? "{d 'YYYY-MM-DD'}" : DateFormat.Trim().Replace("ANSI92", "{d 'YYYY-MM-DD'}");
                    string delimiter = (DateDelimiter ?? "").Trim();
                    return delimiter + mask.Replace("YYYY", dt.ToString("yyyy")).Replace("MM", dt.ToString("MM")).Replace("DD", dt.ToString("dd")).Replace("hh", dt.ToString("HH")).Replace("mm", dt.ToString("mm")).Replace("ss", dt.ToString("ss")) + delimiter;
                default:
                    return GetStringValueDelimited(value);
            }
        }
    }

    /// <summary>
    /// The container (table, view or join) a report reads from: the report_entity row of type 1.
    /// </summary>
    public class Container : MetadataBase
    {
        internal override string DBTableName { get { return "container"; } }

        internal Container(string svdConnectionString, Report report, string tenantCode)
            : base(svdConnectionString)
        {
            SetData("select [container].* from report_entity inner join [container] on [container].id = report_entity.entity_id where report_entity_type_id = 1 and report_id = " + report.ID);
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID { get; set; }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("source", typeof(string), true)]
        public string Source { get; set; }

        [MetaDataField("is_join", typeof(int), true)]
        public int IsJoin { get; set; }
    }
}
