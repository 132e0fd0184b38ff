/*
 * Turns a stored operator_id into the operator text put into generated SQL and into a display
 * name. ReportFilter, ReportAggregateFilter and ReportParameter each create one from their
 * OperatorID on every read. SQLStatement compares those ids with this enum to decide two things:
 * for IsLike and IsNotLike it appends a trailing %, and for In, NotIn, InSubQuery and
 * NotInSubQuery it wraps the value in parentheses. For example, id 17 with the value 'a,b' becomes
 * In ('a','b').
 */
namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// Holds only the id it was built with, so each read of Operator or OperatorDescription is a
    /// plain switch on that id.
    /// </summary>
    internal class SQLOperator
    {
        private int _operatorid;

        internal SQLOperator(int operatorID)
        {
            _operatorid = operatorID;
        }

        /// <summary>
        /// These numbers are the values stored in operator_id. Changing one would change how every
        /// saved filter and parameter with that id reads.
        /// </summary>
        public enum Operators
        {
            EqualTo = 1,
            GreaterThan = 2,
            LessThan = 3,
            LessThanOrEqualTo = 4,
            GreaterThanOrEqualTo = 5,
            IsLike = 6,
            NotEqualTo = 7,
            BeginsWith = 8,
            EndsWith = 9,
            Contains = 10,
            DoesNotBeginWith = 11,
            DoesNotEndWith = 12,
            DoesNotContain = 13,
            IsNull = 14,
            IsNotNull = 15,
            IsNotLike = 16,
            In = 17,
            NotIn = 18,
            InSubQuery = 19,
            NotInSubQuery = 20,
            InParallelQuery = 21,
            NotInParallelQuery = 22
        }

        public int OperatorID { 
            get{
                return _operatorid;
            } 
        }

        /// <summary>
        /// InSubQuery and NotInSubQuery produce the same text as In and NotIn. The distinct ids
        /// matter only where callers check them. Texts containing &lt;&lt;...&gt;&gt; markers are
        /// returned verbatim; this class does not expand them.
        /// </summary>
        public string Operator
        {
            get {
                switch (OperatorID)
                {
                    case (int)Operators.EqualTo: return "=";
                    case (int)Operators.GreaterThan: return ">";
                    case (int)Operators.LessThan: return "<";
                    case (int)Operators.LessThanOrEqualTo: return "<=";
                    case (int)Operators.GreaterThanOrEqualTo: return ">=";
                    case (int)Operators.IsLike: return "Like";
                    case (int)Operators.NotEqualTo: return "<>";
                    case (int)Operators.BeginsWith: return "Like <<PARAM%>>";
                    case (int)Operators.EndsWith: return "Like <<%PARAM>>";
                    case (int)Operators.Contains: return "Like <<%PARAM%>>";
                    case (int)Operators.DoesNotBeginWith: return "Not Like <<PARAM%>>";
                    case (int)Operators.DoesNotEndWith: return "Not Like <<%PARAM>>";
                    case (int)Operators.DoesNotContain: return "Not Like <<%PARAM%>>";
                    case (int)Operators.IsNull: return "Is Null";
                    case (int)Operators.IsNotNull: return "Is Not Null";
                    case (int)Operators.IsNotLike: return "Not Like";
                    case (int)Operators.In: return "In";
                    case (int)Operators.NotIn: return "Not In";
                    case (int)Operators.InSubQuery: return "In";
                    case (int)Operators.NotInSubQuery: return "Not In";
                    case (int)Operators.InParallelQuery: return "In Parallel Query <<PQ>>";
                    case (int)Operators.NotInParallelQuery: return "Not In Parallel Query <<PQ>>";
                    // Any id outside 1 to 22, including 0, returns this text. The same text would
                    // then be written into the generated SQL.
                    default: return "UNKNOWN OPERATOR";
                }
            }
        }

        /// <summary>
        /// The text matches Operator except for the comparison and pattern operators, which get
        /// worded names. For example, 8 returns "Begins With" here but "Like
        /// &lt;&lt;PARAM%&gt;&gt;" from Operator.
        /// </summary>
        public string OperatorDescription
        {
            get
            {
                switch (OperatorID)
                {
                    case (int)Operators.EqualTo: return "Equal To";
                    case (int)Operators.GreaterThan: return "Greater Than";
                    case (int)Operators.LessThan: return "Less Than";
                    case (int)Operators.LessThanOrEqualTo: return "Less Than Or Equal To";
                    case (int)Operators.GreaterThanOrEqualTo: return "Greater Than Or Equal To";
                    case (int)Operators.IsLike: return "Like";
                    case (int)Operators.NotEqualTo: return "Not Equal To";
                    case (int)Operators.BeginsWith: return "Begins With";
                    case (int)Operators.EndsWith: return "Ends With";
                    case (int)Operators.Contains: return "Contains";
                    case (int)Operators.DoesNotBeginWith: return "Does Not Begin With";
                    case (int)Operators.DoesNotEndWith: return "Does Not End With";
                    case (int)Operators.DoesNotContain: return "Does Not Contain";
                    case (int)Operators.IsNull: return "Is Null";
                    case (int)Operators.IsNotNull: return "Is Not Null";
                    case (int)Operators.IsNotLike: return "Not Like";
                    case (int)Operators.In: return "In";
                    case (int)Operators.NotIn: return "Not In";
                    case (int)Operators.InSubQuery: return "In";
                    case (int)Operators.NotInSubQuery: return "Not In";
                    case (int)Operators.InParallelQuery: return "In Parallel Query <<PQ>>";
                    case (int)Operators.NotInParallelQuery: return "Not In Parallel Query <<PQ>>";
                    default: return "UNKNOWN OPERATOR";
                }
            }
        }
    }
}
