/*
 * Represents one report parameter (report_entity type 4): an operator, a user-set Value that
 * starts as the stored default, and an optional lookup list of choices. LookupSQL chooses how the
 * list of choices is built from LookupTypeID. It reads the field from the report's container
 * query, uses hand-written SQL, or reads a named table. GetLookupData runs that SQL against the
 * report's data connection rather than the metadata database. SQLStatement reads Value, Operator
 * and FieldADODBDataType to add this parameter to the WHERE clause after the filters.
 */
using System;
using System.Data;

namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// The Parameter class contains all the metadata information for a particular parameter.
    /// </summary>
    public class ReportParameter : MetadataBase
    {
        private Report _report;

        internal override string DBTableName { get { return "report_entity"; } }

        /// <summary>
        /// Loads every parameter of the report. Report.Parameters walks this object only to collect
        /// the ids.
        /// </summary>
        internal ReportParameter(Report report)
            : base(report.SVDConnectionString)
        {
            _report = report;
            SetData("select expression.lookup_type, expression.lookup, expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 4 and report_id = " + _report.ID + "  order by report_id, sequence_id"); ;
            // Value starts equal to the stored comparator. Callers overwrite it before
            // SQLStatement reads it.
            Value = DefaultValue;
        }

        internal ReportParameter(Report report, int parameterID)
            : base(report.SVDConnectionString)
        {
            _report = report;
            SetData("select expression.lookup_type, expression.lookup, expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 4 and report_id = " + _report.ID + " and report_entity.id = " + parameterID + "  order by report_id, sequence_id");
            Value = DefaultValue;
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID { get; set; }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("source", typeof(string))]
        public string FieldName { get; set; }

        [MetaDataField("adType", typeof(int))]
        public int FieldADODBDataType { get; set; }

        /// <summary>
        /// Has no MetaDataField attribute, so it is not read from the row here.
        /// </summary>
        public string Description { get; set; }

        [MetaDataField("operator_id", typeof(int), true)]
        public int OperatorID { get; set; }

        public string Operator
        {
            get
            {
                SQLOperator SQLOp = new SQLOperator(OperatorID);
                return SQLOp.Operator;
            }
        }

        public string OperatorDescription
        {
            get
            {
                SQLOperator SQLOp = new SQLOperator(OperatorID);
                return SQLOp.OperatorDescription;
            }
        }

        /// <summary>
        /// The value that SQLStatement actually uses in the query. DefaultValue is read only to
        /// seed it.
        /// </summary>
        public string Value { get; set; }

        [MetaDataField("comparator", typeof(string), true)]
        public string DefaultValue { get; set; }

        // 0 is none, 1 is container (Internal table field name), 2 is manual sql statement (Internal Lookup Data Field)

        [MetaDataField("lookup_type", typeof(int))]
        public int LookupTypeID { get; set; }

        [MetaDataField("lookup", typeof(string))]
        public string InternalLookupData { get; set; }

        /// <summary>
        /// True for the four ADODB date and time types. This makes HasLookup true even when
        /// LookupTypeID is 0.
        /// </summary>
        public bool IsDateLookup
        {
            get
            {
                if (FieldADODBDataType == (int)ADODB.DataTypeEnum.adDBDate ||
                    FieldADODBDataType == (int)ADODB.DataTypeEnum.adDBTimeStamp ||
                    FieldADODBDataType == (int)ADODB.DataTypeEnum.adDBTime ||
                    FieldADODBDataType == (int)ADODB.DataTypeEnum.adDate)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// A parameter has a lookup when it is a date type or when LookupSQL is non-empty, which
        /// covers lookup types 1, 2 and 3.
        /// </summary>
        public bool HasLookup { get { return (IsDateLookup || !string.IsNullOrEmpty(LookupSQL)); } }

        public string LookupSQL
        {
            get
            {
                // If for a Containerized lookup.
                switch (LookupTypeID)
                {
                    case 1: // Assume a field in the container table.
                        return GetLookupSQLFromContainer(FieldName);
                    case 2: // Assume a valid SQL statement that will work as a body of a SELECT statement.
                        return InternalLookupData;
                    case 3: // Assume FieldName is a [Table].[Field] representing a pair of valid nested table and field within the mapped container.
                        return GetLookupSQLFromBaseTable(FieldName);       
                    default:
                        return ""; // Return empty string. No lookup.
                }
            }
        }

        [MetaDataField("boolean_or_filter", typeof(bool))]
        public bool UseORLogic { get; set; }

        [MetaDataField("pre_logic_breaker", typeof(bool))]
        public bool UseOpenBracket { get; set; }

        [MetaDataField("suf_logic_breaker", typeof(bool))]
        public bool UseCloseBracket { get; set; }

        /// <summary>
        /// Builds a query over a table named in FieldName. For example, "Orders.Region" gives
        /// "SELECT DISTINCT Orders.Region FROM Orders ORDER BY Orders.Region". Only the parts
        /// before and after the first period are read, and a value with no period throws on index
        /// 1.
        /// </summary>
        private string GetLookupSQLFromBaseTable(string tableFieldPair)
        {
            // The Table and Field are separated by a period. There are only two items in the array.
            // The first item is the table.
            string tableName = tableFieldPair.Split(new string[] { "." }, StringSplitOptions.None)[0];

            // The second item is the field.
            string fieldName = tableFieldPair.Split(new string[] { "." }, StringSplitOptions.None)[1];

            string SQL = "SELECT ";

            // DISTINCT is added only when the report's connection reports support for it.
            if (_report.Connection.SupportsDistinct)
            {
                SQL += "DISTINCT ";
            }

            SQL += tableFieldPair + " FROM " + tableName + " ORDER BY " + tableFieldPair;
            return SQL;
        }

        private string GetLookupSQLFromContainer(string tableFieldPair)
        {
            string SQL = "SELECT ";

            if (_report.Connection.SupportsDistinct)
            {
                SQL += "DISTINCT ";
            }

            // FROMClause already starts with "FROM ". For FieldName "Region", the result is
            // "SELECT DISTINCT Region FROM <container source> ORDER BY Region", so the choices
            // come from the same source as the report.
            SQL += tableFieldPair + " " + _report.SQLStatement.FROMClause + " ORDER BY " + tableFieldPair;
            return SQL;
        }

        /// <summary>
        /// Runs the lookup against the report's DataConnectionString, the data source, through a
        /// new GData created for this call.
        /// </summary>
        public DataTable GetLookupData()
        {
            GData gd = new GData(_report.DataConnectionString);
            DataTable dt = new DataTable();
            return gd.GetDataTable(LookupSQL);
        }
    }
}
