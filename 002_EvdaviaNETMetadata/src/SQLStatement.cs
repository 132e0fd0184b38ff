using System;
using System.Linq;
using System.Data;

namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// Builds a report's SQL from its metadata. All clauses are built in the constructor; the
    /// properties only hold the results.
    /// </summary>
    public class SQLStatement : MetadataBase
    {
        private Report _report;

        public string SELECTClause { get; set; }
        public string FROMClause { get; set; }
        public string WHEREClause { get; set; }
        public string GROUPBYClause { get; set; }
        public string HAVINGClause { get; set; }
        public string ORDERBYClause { get; set; }

        public string FullStatement { get; set; }

        /// <summary>
        /// No table of its own; base class is used only for its metadata data access.
        /// </summary>
        internal override string DBTableName { get { return ""; } }

        public SQLStatement(Report report)
            : base(report.SVDConnectionString)
        {
            // Get report
            _report = report;

            // Union reports get empty clauses, since their sub-reports carry the SQL.
            if (report.IsUnionReport)
            {
                SELECTClause = "";
                FROMClause = "";
                WHEREClause = "";
                GROUPBYClause = "";
                HAVINGClause = "";
                ORDERBYClause = "";

                FullStatement = "";

                return;
            }

            // Fields that don't get aggregated are set here.
            string tema = "";
            string c_gro = "";
            string SQL = "";

            // Create the select field list.
            string sel_noag = "select report_entity.name, expression.source, expression.is_raw_field, expression.adType from report_entity inner join expression on expression.id = report_entity.entity_id where report_id = ";

            DataTable dt_sel;
            // Column rows in sequence_id order set the SELECT list order.
            SQL = sel_noag + _report.ID + " and report_entity_type_id = 2 order by sequence_id";
            dt_sel = _GData.GetDataTable(SQL);

            sel_noag = "";
            foreach (DataRow dr in dt_sel.Rows)
            {
                if (sel_noag != "") { sel_noag += ",\r\n"; }

                // Excel expressions (is_raw_field 2) are turned into a delimited string value with
                // a leading "=".
                if ((int)dr["is_raw_field"] == 2)
                {
                    sel_noag += _report.Connection.GetStringValueDelimited("=" + dr["source"].ToString());
                }
                else
                {
                    sel_noag += dr["source"].ToString();
                }
            }

            // Saves the bare column list for GROUP BY before the SELECT keyword is added.
            tema = sel_noag;
            sel_noag = "SELECT \r\n" + sel_noag;

            // Decision has been made to return all fields regardless when whether no aggregates have 
            // been specified.

            // Create FROM clause.
            string c_from = "";
            string c_from_table = "select [container].source,        [container].is_join,        connection_type.format,        connection_info.server,        connection_info.[catalog],        connection_info.uid,        connection_info.pwd,        [container].connection_info_id,        entity_id as containerid from ((report_entity inner join [container]         on [container].id = report_entity.entity_id)       inner join connection_info         on connection_info.id = [container].connection_info_id)       inner join connection_type         on connection_type.id = connection_info.connection_type_id  where report_id = ";
            // Container rows are report_entity type 1; only the first one is used below.
            SQL = c_from_table + _report.ID + " and report_entity_type_id = 1";
            dt_sel = _GData.GetDataTable(SQL);

            c_from = "FROM ";

            // Whether the source of the container is a graphical join or not.
            // Just get the whole SQL statement here.
            if (dt_sel.Rows[0]["is_join"].ToString() == "3") // 3 = Graphical Join Constant
            {
                // A graphical join (is_join 3) keeps its join rows in source; other containers use
                // source as the FROM text directly.
                c_from += GetGraphicalJoinSQL(dt_sel.Rows[0]["source"].ToString());
            }
            else
            {
                c_from += dt_sel.Rows[0]["source"].ToString();
            }

            // Create WHERE clause.
            string c_whe = "";
            // Filters come first, then parameters, all in one WHERE; each item's UseORLogic
            // decides how it joins the previous item, and the first item's setting is ignored.
            foreach (ReportFilter fil in _report.Filters)
            {
                if (c_whe != "")
                {
                    if (fil.UseORLogic)
                    {
                        c_whe += "\r\nOR ";
                    }
                    else
                    {
                        c_whe += "\r\nAND ";
                    }
                }
                if (fil.UseOpenBracket) { c_whe += "("; }
                 // Determine whether the user just needs the value escaped because it's a string. 
                // NOTE: It is assumed at this point that the string has been rid of its special quoted characters.
                // Number are treated as such, too.

                // If Filter Type is 0, the user wants to ADD different filters that are but all equal in their evaluation.
                // No need to do SELECT aggregator(FieldName) FROM ReportFilterFieldNameSource...
                string filterVal = fil.FilterValue;
                switch (fil.OperatorID)
                {
                    // Like and Not Like get a trailing "%", so they match as begins-with; "ab"
                    // becomes "ab%" before quoting.
                    case (int)SQLOperator.Operators.IsLike:
                        // A character wildcard will be attached to the end of the value before escaping.
                        filterVal += "%";
                        break;
                    case (int)SQLOperator.Operators.IsNotLike:
                        // A character wildcard will be attached to the end of the value before escaping.
                        filterVal += "%";
                        break;
                }

                // Filter Type is 1, the user wants to COMPARE Fields with lots of value similar to Advanced Filter in Excel.
                // No need to escape value...

                if (fil.FilterTypeID == 0)
                {
                    filterVal = _report.Connection.GetValueSQLStatementPrepared(filterVal, fil.FilterValueADODBDataType);
                }
 
                // Place filter on an easier to handle variable called "filterComposite".
                string filterComposite = fil.FieldName + " " + fil.Operator + " " + this.GetValueWrappedWithRoundBracketsIfNecessary(filterVal, fil.OperatorID);

                c_whe += filterComposite;

                if (fil.UseCloseBracket)
                {
                    // If we haven't use an opening bracket yet in this if-statement, add one here.
                    if (!fil.UseOpenBracket)
                    {
                        // A close bracket with no matching open puts "(" in front of everything
                        // built so far, so the group runs from the first condition.
                        c_whe = "(" + c_whe;
                    }
                    c_whe += " )";
                }
            }

            foreach (ReportParameter par in _report.Parameters)
            {
                if (c_whe != "")
                {
                    if (par.UseORLogic)
                    {
                        c_whe += "\r\nOR ";
                    }
                    else
                    {
                        c_whe += "\r\nAND ";
                    }
                }
                if (par.UseOpenBracket) { c_whe += "("; }
                // Determine whether the user just needs the value escaped because it's a string. 
                // NOTE: It is assumed at this point that the string has been rid of its special quoted characters.
                // Number are treated as such, too.
              
                // Process the value and wrap everything within single (') quotes.
                string paramVal = par.Value;

                switch (par.OperatorID)
                {
                    case (int)SQLOperator.Operators.IsLike:
                        // A character wildcard will be attached to the end of the value before escaping.
                        paramVal += "%";
                        break;
                    case (int)SQLOperator.Operators.IsNotLike:
                        // A character wildcard will be attached to the end of the value before escaping.
                        paramVal += "%";
                        break;
                }

                // Parameters are always quoted and prepared, as they have no column-to-column
                // type.
                paramVal = _report.Connection.GetValueSQLStatementPrepared(paramVal, par.FieldADODBDataType);

                // Place filter on an easier to handle variable called "parameterComposite".
                string parameterComposite = par.FieldName + " " + par.Operator + " " + this.GetValueWrappedWithRoundBracketsIfNecessary(paramVal, par.OperatorID);
                c_whe += parameterComposite;
                if (par.UseCloseBracket)
                {
                    // If we haven't use an opening bracket yet in this if-statement, add one here.
                    if (!par.UseOpenBracket)
                    {
                        c_whe = "(" + c_whe;
                    }
                    c_whe += " )";
                }
            }

            // If there's no filters, omit the WHERE keyword.
            if (c_whe != "")
            {
                // The whole condition list is wrapped in brackets, so any OR inside stays inside
                // WHERE.
                c_whe = "\r\nWHERE \r\n(" + c_whe + "\r\n)";
            }

            // Create HAVING clause.
            string c_hav = "";
            foreach (ReportAggregateFilter fil in _report.AggregateFilters)
            {
                if (c_hav != "")
                {
                    if (fil.UseORLogic)
                    {
                        c_hav += "\r\nOR ";
                    }
                    else
                    {
                        c_hav += "\r\nAND ";
                    }
                }
                if (fil.UseOpenBracket) { c_hav += "("; }

                // Determine whether the user just needs the value escaped because it's a string. 
                // NOTE: It is assumed at this point that the string has been rid of its special quoted characters.
                // Number are treated as such, too.
              
                // If Filter Type is 0, the user wants to ADD different filters that are but all equal in their evaluation.
                // No need to do SELECT aggregator(FieldName) FROM ReportFilterFieldNameSource...
                string filterVal = fil.FilterValue;
                switch (fil.OperatorID)
                {
                    case (int)SQLOperator.Operators.IsLike:
                        // A character wildcard will be attached to the end of the value before escaping.
                        filterVal += "%";
                        break;
                    case (int)SQLOperator.Operators.IsNotLike:
                        // A character wildcard will be attached to the end of the value before escaping.
                        filterVal += "%";
                        break;
                }

                // Filter Type is 1, the user wants to COMPARE Fields with lots of value similar to Advanced Filter in Excel.
                // No need to escape value...

                if (fil.FilterTypeID == 0)
                {
                    filterVal = _report.Connection.GetValueSQLStatementPrepared(filterVal, fil.FilterValueADODBDataType);
                }

                // Place filter on an easier to handle variable called "filterComposite".
                string filterComposite = fil.AggregatorType + "(" + fil.FieldName + ") " + fil.Operator + " " + this.GetValueWrappedWithRoundBracketsIfNecessary(filterVal, fil.OperatorID);
                // Gives, for example, "SUM(amount) > 100".
                c_hav += filterComposite;
                if (fil.UseCloseBracket)
                {
                    // If we haven't use an opening bracket yet in this if-statement, add one here.
                    if (!fil.UseOpenBracket)
                    {
                        c_hav = "(" + c_hav;
                    }
                    c_hav += " )";
                }
            }

            // If there's no filters, omit the HAVING keyword.
            if (c_hav != "")
            {
                c_hav = "\r\nHAVING \r\n(" + c_hav + "\r\n)";
            }

 
            // Create GROUP BY clause.
            // GROUP BY clause is basically all the non-aggregate select fields
            if (_report.AggregateFilters.Count > 0)
            {
                c_gro = "\r\nGROUP BY\r\n" + tema;
            }

            // Set class constants for SELECT, FROM, WHERE, GROUP BY, HAVING.
            SELECTClause = sel_noag;
            FROMClause = c_from;
            WHEREClause = c_whe;
            GROUPBYClause = c_gro;
            HAVINGClause = c_hav;

            // Concatenate all of the above.
            string fullSQLStatement = sel_noag + "\r\n" + c_from + c_whe + c_gro + c_hav;
            FullStatement = fullSQLStatement;
        }

        private string GetValueWrappedWithRoundBracketsIfNecessary(string val, int operatorID)
        {
            string outputStatement = val;
            // Only quoted values are split: 'a,b' becomes 'a','b', so a comma inside one value
            // also splits it.
            if (outputStatement.StartsWith("'"))
            {
                // If the value is a string, then the IN filter will be separated by a comma "," following and preceding
                // a single quote (') per item.
                outputStatement = outputStatement.Replace(",", "','");
            }

            // Only the In and Not In ids get brackets; the prepared value already holds the list.
            switch (operatorID)
            {
                case (int)SQLOperator.Operators.In:
                    outputStatement = "(" + outputStatement + ")";
                    break;
                case (int)SQLOperator.Operators.InSubQuery:
                    outputStatement = "(" + outputStatement + ")";
                    break;
                case (int)SQLOperator.Operators.NotIn:
                    outputStatement = "(" + outputStatement + ")";
                    break;
                case (int)SQLOperator.Operators.NotInSubQuery:
                    outputStatement = "(" + outputStatement + ")";
                    break;
            }

            return outputStatement;
        }

        public override string ToString()
        {
            return FullStatement;
        }

        private string GetGraphicalJoinSQL(string graphicalJoinData)
        {
            string output = "";

            // Get the rows first to be able to iterate through them.
            string[] rows = graphicalJoinData.Split(new string[] { "\r\n" }, StringSplitOptions.None);

            string previousRightTable = "";
            foreach (string row in rows)
            {
                // Columns are separated by the :<:>: delimiter.
                string[] columns = row.Split(new string[] { ":<:>:" }, StringSplitOptions.None);

                // Get left table metadata.
                string leftTable = columns[1];
                string leftField = columns[2];

                // Get right table metadata.
                string rightTable = columns[3];
                string rightField = columns[4];

                // Get join type:
                // INNER = 1
                // LEFT = 2
                // FULL OUTER = 3
                int joinTypeID = int.Parse(columns[7]);

                string joinType = "";
                switch (joinTypeID)
                {
                    case 1: // Inner join
                        joinType = "INNER JOIN";
                        break;
                    case 2: // Left join
                        joinType = "LEFT JOIN";
                        break;
                    case 3: // Full Outer
                        joinType = "FULL OUTER JOIN";
                        break;
                }

                // If the right table is the same as the previous right table, only the extra join condition is added.
                if (rightTable == previousRightTable)
                {
                    // These names are passed through the same delimiting calls used for a new join.
                    output += string.Format(" AND {0}.{1} = {2}.{3}", _report.Connection.GetTableNameDelimited(leftTable), _report.Connection.GetFieldNameDelimited(leftField), _report.Connection.GetTableNameDelimited(rightTable), _report.Connection.GetFieldNameDelimited(rightField));
                    continue;
                }

                // Close the previously leftmost table in the FROM list.
                if (output != "")
                {
                    // Brackets the joins built so far before the next join is added, giving nested
                    // joins such as "(A JOIN B ON ...) JOIN C ON ...".
                    output = "(" + output + ")";
                }

                // If the output is blank, add the leftmost table.
                if (output == "") { output = _report.Connection.GetTableNameDelimited(leftTable); }

                // Add a new join to output.
                output += string.Format("\r\n{0} {1}\r\n  ON {2}.{3} = {4}.{5}", joinType, _report.Connection.GetTableNameDelimited(rightTable), _report.Connection.GetTableNameDelimited(leftTable), _report.Connection.GetFieldNameDelimited(leftField), _report.Connection.GetTableNameDelimited(rightTable), _report.Connection.GetFieldNameDelimited(rightField));

                // Set the previous right table to the right table.
                previousRightTable = rightTable;
            }

            return output;
        }
    }
}
