/*
 * Holds the metadata for one report and for three kinds of report_entity rows attached to it:
 * columns (type 2), filters (type 3) and aggregate filters (type 7). Parameters (type 4) are
 * loaded through ReportParameter. Each child list is filled on its first read by opening one
 * object over all matching rows and walking it with Count, IsLast and MoveNext. The list is then
 * kept until Report.ID is set again. A union report (consolidator 3) has no data connection
 * string, SQL statement or container of its own; it lists sub-reports instead. SQLStatement reads
 * these lists in sequence_id order to build its WHERE, HAVING and GROUP BY text.
 */
using System.Collections.Generic;
using System.Data;

namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// The Report class contains all the metadata information about a specific report.
    /// </summary>
    public class Report : MetadataBase
    {
        /// <summary>
        /// Created on the first read of Connection and cleared by the ID setter, so the connection
        /// always follows the current report ID.
        /// </summary>
        private Connection _conn;
        /// <summary>
        /// The five list fields stay null until their property is first read. Null means "not
        /// loaded yet", while an empty list means "loaded, nothing found".
        /// </summary>
        private List<ReportColumn> _columns;
        private List<ReportParameter> _params;
        private List<ReportFilter> _filters;
        private List<ReportAggregateFilter> _aggfilters;
        private List<Report> _subreports;
        /// <summary>
        /// Passed unchanged to every Connection, Container and sub-report created from this report.
        /// </summary>
        private string _tenantCode;
        private int _ID;

        internal override string DBTableName { get { return "report"; } }

        /// <summary>
        /// Selects every report ordered by id. ReportFolder uses this as one shared row set and
        /// scans it with MoveFirst, MoveNext and IsLast.
        /// </summary>
        internal Report(string svdConnectionString, string tenantCode)
            : base(svdConnectionString)
        {
            _tenantCode = tenantCode;
            SetData("select report.* from report order by id");
            // Defaults to sheet 1. Only SubReports gives a report a different sheet, taken from
            // its comparator column.
            OutputToSheetNumber = 1;
        }

        internal Report(string svdConnectionString, int ID, string tenantCode)
            : base(svdConnectionString)
        {
            _tenantCode = tenantCode;
            // Selects the single report with the given id.
            SetData("select report.* from report where id = " + ID);
            OutputToSheetNumber = 1;
        }

        /// <summary>
        /// Wraps a row that is already loaded, so no query is issued. ReportFolder uses this to
        /// copy one row out of its shared row set.
        /// </summary>
        internal Report(string svdConnectionString, DataRow dr, string tenantCode)
            : base(svdConnectionString)
        {
            _tenantCode = tenantCode;
            SetData(dr);
            OutputToSheetNumber = 1;
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID
        {
            get { return _ID; }
            // Every cached child list and the connection are dropped before the new id is stored,
            // so the next read of any of them queries again for the new id.
            set
            {
                _conn = null;
                _params = null;
                _filters = null;
                _aggfilters = null;
                _subreports = null;
                _columns = null;
                _ID = value;
            }
        }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("description", typeof(string), true)]
        public string Description { get; set; }

        [MetaDataField("output_template", typeof(string), true)]
        public string ExcelTemplate { get; set; }

        [MetaDataField("post_macros", typeof(string), true)]
        public string PostRunMacros { get; set; }

        [MetaDataField("run_addins", typeof(string), true)]
        public string PostRunAddIns { get; set; }

        public int OutputToSheetNumber { get; set; }

        /// <summary>
        /// Compares the text of the consolidator column with "3". An integer 3 and the string "3"
        /// both give true; anything else, including DBNull, gives false.
        /// </summary>
        public bool IsUnionReport
        {
            get
            {
                // Reads the current DataRow directly, so this depends on the row loaded by the
                // constructor rather than on a mapped property.
                return (DataRow["consolidator"].ToString() == "3");
            }
        }

        public List<Report> SubReports
        {
            get
            {
                // The list is cached even when it is empty, so a report that is not a union report
                // returns the same empty list on every read.
                if (_subreports == null)
                {
                    _subreports = new List<Report>();
                    if (IsUnionReport)
                    {
                        // Rows of type 9 link this union report to its member reports. entity_id
                        // is the member report's id, and comparator holds the sheet it is written
                        // to.
                        string SQL = "select entity_id, comparator from report_entity where report_entity_type_id = 9 and report_id = " + ID;
                        foreach (DataRow dr in _GData.GetDataTable(SQL).Rows)
                        {
                            // Each member is loaded with its own query by id and gets the same
                            // tenant code.
                            Report r = new Report(SVDConnectionString, (int)dr["entity_id"], _tenantCode);
                            // comparator is parsed as an integer. For example, "2" sends that
                            // sub-report to sheet 2, while a value that is not a number makes
                            // int.Parse throw.
                            r.OutputToSheetNumber = int.Parse(dr["comparator"].ToString());
                            _subreports.Add(r);
                        }
                    }
                }
                return _subreports;
            }
        }

        public Connection Connection
        {
            get
            {
                // Created once per ID and passed this report's ID, not a connection id.
                if (_conn == null)
                {
                    _conn = new Connection(SVDConnectionString, ID, _tenantCode);
                }
                return _conn;
            }
        }

        #region Format related connection properties.

        public string DataConnectionString
        {
            get
            {
                // A union report has no single data source of its own, so it returns an empty
                // string instead of touching Connection.
                if (IsUnionReport)
                {
                    return "";
                }
                else
                {
                    return this.Connection.ConnectionString;
                }
            }
        }

        #endregion

        /// <summary>
        /// A union report gets null here. For any other report a new SQLStatement is built on every
        /// read, which re-runs its queries and uses the current Filters, Parameters and
        /// AggregateFilters.
        /// </summary>
        public SQLStatement SQLStatement
        {
            get
            {
                if (IsUnionReport)
                {
                    return null;
                }
                else
                {
                    return new SQLStatement(this);
                }
            }
        }

        /// <summary>
        /// Returns null for a union report. Otherwise it returns a new Container on every read;
        /// nothing is cached.
        /// </summary>
        public Container SourceContainer
        {
            get
            {
                if (!IsUnionReport)
                {
                    return new Container(SVDConnectionString, this, _tenantCode);
                }
                else { return null; }
            }
        }

        public List<ReportColumn> Columns
        {
            get
            {
                if (_columns == null)
                {
                    _columns = new List<ReportColumn>();
                    // This object holds all type-2 rows of the report, ordered by sequence_id. The
                    // loop below reads it row by row.
                    ReportColumn col = new ReportColumn(this);
                    // A report with no column rows leaves Count at 0, so the list stays empty and
                    // is not re-queried on later reads.
                    while (col.Count != 0)
                    {
                        // Each column wraps the current row directly, so this list costs one query
                        // in total.
                        _columns.Add(new ReportColumn(this, col.DataRow));
                        // The check comes after the Add, so the last row is still included; a
                        // single-row result adds one column and stops.
                        if (col.IsLast) { break; }
                        col.MoveNext();
                    }
                }

                return _columns;
            }
        }

        public List<ReportFilter> Filters
        {
            get
            {
                if (_filters == null)
                {
                    _filters = new List<ReportFilter>();
                    ReportFilter fil = new ReportFilter(this);
                    while (fil.Count != 0)
                    {
                        // Unlike Columns, each filter is re-loaded by its id with a further query,
                        // which gives one query per filter on top of the listing query.
                        _filters.Add(new ReportFilter(this, fil.ID));
                        if (fil.IsLast) { break; }
                        fil.MoveNext();
                    }
                }

                return _filters;
            }
        }

        public List<ReportParameter> Parameters
        {
            get
            {
                if (_params == null)
                {
                    _params = new List<ReportParameter>();
                    ReportParameter par = new ReportParameter(this);
                    while (par.Count != 0)
                    {
                        // Loading by id also seeds Value from DefaultValue in the ReportParameter
                        // constructor.
                        _params.Add(new ReportParameter(this, par.ID));
                        if (par.IsLast) { break; }
                        par.MoveNext();
                    }
                }
                return _params;
            }
        }

        /// <summary>
        /// Type-7 rows, loaded the same way as Filters. SQLStatement turns them into HAVING terms
        /// and adds a GROUP BY clause when at least one exists.
        /// </summary>
        public List<ReportAggregateFilter> AggregateFilters
        {
            get
            {
                if (_aggfilters == null)
                {
                    _aggfilters = new List<ReportAggregateFilter>();
                    ReportAggregateFilter fil = new ReportAggregateFilter(this);
                    while (fil.Count != 0)
                    {
                        _aggfilters.Add(new ReportAggregateFilter(this, fil.ID));
                        if (fil.IsLast) { break; }
                        fil.MoveNext();
                    }
                }

                return _aggfilters;
            }
        }
    }

    /// <summary>
    /// One aggregate filter on a report, joined to its expression so that source becomes FieldName
    /// and adType sets how the compared value is prepared.
    /// </summary>
    public class ReportAggregateFilter : MetadataBase
    {
        private Report _report;
        private string _filtervalue;

        internal override string DBTableName { get { return "report_entity"; } }

        internal ReportAggregateFilter(Report report)
            : base(report.SVDConnectionString)
        {
            _report = report;
            // Without an id, this selects all type-7 rows of the report in sequence_id order.
            // Report.AggregateFilters walks it to collect the ids.
            SetData("select expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 7 and report_id = " + _report.ID + "  order by report_id, sequence_id");;
        }

        internal ReportAggregateFilter(Report report, int filterID)
            : base(report.SVDConnectionString)
        {
            _report = report;
            // Narrows the same query to one report_entity id.
            SetData("select expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 7 and report_id = " + _report.ID + " and report_entity.id = " + filterID + "  order by report_id, sequence_id"); ;
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID { get; set; }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("source", typeof(string))]
        public string FieldName { get; set; }

        [MetaDataField("aggregator", typeof(int), true)]
        public int AggregatorID { get; set; }

        /// <summary>
        /// Maps the stored aggregator number to an SQL function name; for example, 3 gives "SUM".
        /// Any other number, including 0, gives "UNKNOWN AGGREGATOR". SQLStatement writes this name
        /// in front of the field.
        /// </summary>
        public string AggregatorType
        {
            get
            {
                switch (AggregatorID)
                {
                    case 1: return "MAX";
                    case 2: return "MIN";
                    case 3: return "SUM";
                    case 4: return "AVG";
                    case 5: return "COUNT";
                    default: return "UNKNOWN AGGREGATOR";
                }
            }
        }

        [MetaDataField("operator_id", typeof(int), true)]
        public int OperatorID { get; set; }

        /// <summary>
        /// A new SQLOperator is built on every read; nothing is cached.
        /// </summary>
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
        /// The getter depends on FilterTypeID. When it is 0, the stored comparator text comes back
        /// unchanged.
        /// </summary>
        [MetaDataField("comparator", typeof(string), true)]
        public string FilterValue
        {
            get
            {
                if (FilterTypeID == 0)
                {
                    return _filtervalue;
                }
                else
                {
                    // For any other filter type, comparator must hold an expression id. For
                    // example, "15" returns the source of expression 15, which compares one field
                    // with another. Text that is not a number makes int.Parse throw.
                    string SQL = "select source from expression where id = " + int.Parse(_filtervalue);
                    return _GData.GetDataValue(SQL).ToString();
                }
            }
            set { _filtervalue = value; }
        }

        [MetaDataField("adType", typeof(int))]
        public int FilterValueADODBDataType { get; set; }

        [MetaDataField("filt_type", typeof(int), true)]
        public int FilterTypeID { get; set; }

        /// <summary>
        /// 0 and 1 are the only types this code names. SQLStatement escapes the value only for type
        /// 0.
        /// </summary>
        public string FilterType
        {
            get
            {
                switch (FilterTypeID)
                {
                    case 0: return "Normal Filter";
                    case 1: return "Column To Column Filter";
                    default: return "UNKNOWN FILTER TYPE";
                }
            }
        }

        [MetaDataField("boolean_or_filter", typeof(bool), true)]
        public bool UseORLogic { get; set; }

        [MetaDataField("pre_logic_breaker", typeof(bool), true)]
        public bool UseOpenBracket { get; set; }

        [MetaDataField("suf_logic_breaker", typeof(bool), true)]
        public bool UseCloseBracket { get; set; }
    }

    /// <summary>
    /// One output column of a report, joined to its expression to get the field source and
    /// expression type.
    /// </summary>
    public class ReportColumn : MetadataBase
    {
        private Report _report;

        internal override string DBTableName { get { return "report_entity"; } }

        internal ReportColumn(Report report)
            : base(report.SVDConnectionString)
        {
            _report = report;
            SetData("select expression.is_raw_field, expression.lookup_type, expression.lookup, expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 2 and report_id = " + _report.ID + "  order by report_id, sequence_id"); ;
        }

        internal ReportColumn(Report report, int reportColumnID)
            : base(report.SVDConnectionString)
        {
            _report = report;
            SetData("select expression.is_raw_field, expression.lookup_type, expression.lookup, expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 2 and report_id = " + _report.ID + " and report_entity.id = " + reportColumnID + "  order by report_id, sequence_id"); ;
        }

        /// <summary>
        /// Used by Report.Columns to wrap a row that is already loaded without a further query.
        /// </summary>
        internal ReportColumn(Report report, DataRow dr)
            : base(report.SVDConnectionString)
        {
            _report = report;
            SetData(dr);
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID { get; set; }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("source", typeof(string))]
        public string FieldName { get; set; }

        [MetaDataField("is_raw_field", typeof(int))]
        public int FieldExpressionType { get; set; }

        /// <summary>
        /// Expression type 2 is the case SQLStatement passes through GetStringValueDelimited with a
        /// leading "=", instead of writing the source as a plain field.
        /// </summary>
        public bool IsExcelExpression
        {
            get
            {
                return (FieldExpressionType == 2);
            }
        }
    }

    /// <summary>
    /// One WHERE-clause filter of a report (type 3). It is shaped like ReportAggregateFilter but
    /// has no aggregator.
    /// </summary>
    public class ReportFilter : MetadataBase
    {
        private Report _report;
        private string _filtervalue;

        internal override string DBTableName { get { return "report_entity"; } }

        internal ReportFilter(Report report)
            : base(report.SVDConnectionString)
        {
            _report = report;
            // Lists all type-3 rows for the report in sequence_id order; Report.Filters reads only
            // their ids from it.
            SetData("select expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 3 and report_id = " + _report.ID + "  order by report_id, sequence_id"); ;
        }

        internal ReportFilter(Report report, int filterID)
            : base(report.SVDConnectionString)
        {
            _report = report;
            SetData("select expression.source, expression.adType, report_entity.* from report_entity inner join expression on report_entity.entity_id = expression.id where report_entity_type_id = 3 and report_id = " + _report.ID + " and report_entity.id = " + filterID + "  order by report_id, sequence_id"); ;
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID { get; set; }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        [MetaDataField("source", typeof(string))]
        public string FieldName { get; set; }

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
        /// The same rule as the aggregate filter: type 0 returns the stored text, and any other
        /// type treats comparator as an expression id and returns that expression's source.
        /// </summary>
        [MetaDataField("comparator", typeof(string), true)]
        public string FilterValue
        {
            get
            {
                if (FilterTypeID == 0)
                {
                    return _filtervalue;
                }
                else
                {
                    string SQL = "select source from expression where id = " + int.Parse(_filtervalue);
                    return _GData.GetDataValue(SQL).ToString();
                }
            }
            set { _filtervalue = value; }
        }

        [MetaDataField("adType", typeof(int))]
        public int FilterValueADODBDataType { get; set; }

        [MetaDataField("filt_type", typeof(int), true)]
        public int FilterTypeID { get; set; }

        public string FilterType
        {
            get
            {
                switch (FilterTypeID)
                {
                    case 0: return "Normal Filter";
                    case 1: return "Column To Column Filter";
                    default: return "UNKNOWN FILTER TYPE";
                }
            }
        }

        [MetaDataField("boolean_or_filter", typeof(bool))]
        public bool UseORLogic { get; set; }

        [MetaDataField("pre_logic_breaker", typeof(bool))]
        public bool UseOpenBracket { get; set; }

        [MetaDataField("suf_logic_breaker", typeof(bool))]
        public bool UseCloseBracket { get; set; }
    }
}
