// Part of the ADO Recordset stand-in: reads the criteria of Filter and Find
// ("name = 'x' AND (id > 3 OR id < 1)", LIKE with * or % wildcards, #dates#, NULL) into a test of a row.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;

namespace ADODB
{
    internal class Criteria
    {
        private readonly List<string> mTok;
        private readonly Recordset mRs;
        private int mAt;

        private Criteria(string text, Recordset rs)
        {
            mRs = rs;
            mTok = new List<string>();
            foreach (Match m in Regex.Matches(text, @"\s*('(?:[^']|'')*'|#[^#]*#|\[[^\]]*\]|<>|<=|>=|!=|[=<>()]|[^\s=<>()]+)"))
                mTok.Add(m.Groups[1].Value);
        }

        internal static Func<Row, bool> Parse(string text, Recordset rs)
        {
            var c = new Criteria(text, rs);
            var f = c.Or();
            if (c.mAt < c.mTok.Count) throw Bad();
            return f;
        }

        private static Exception Bad() => Connection.Raise(new Error(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another."));
        private string Peek => mAt < mTok.Count ? mTok[mAt] : "";
        private bool Take(string word) { if (string.Equals(Peek, word, StringComparison.OrdinalIgnoreCase)) { mAt++; return true; } return false; }

        private Func<Row, bool> Or()
        {
            var left = And();
            while (Take("OR")) { var l = left; var r = And(); left = row => l(row) || r(row); }
            return left;
        }

        private Func<Row, bool> And()
        {
            var left = Term();
            while (Take("AND")) { var l = left; var r = Term(); left = row => l(row) && r(row); }
            return left;
        }

        private Func<Row, bool> Term()
        {
            if (Take("(")) { var e = Or(); if (!Take(")")) throw Bad(); return e; }
            if (mAt >= mTok.Count) throw Bad();
            int ord = mRs.Fields.Ordinal(mTok[mAt++].Trim('[', ']'));
            bool not = Take("NOT");
            string op = mAt < mTok.Count ? mTok[mAt++].ToUpperInvariant() : throw Bad();
            if (op == "IS") { bool isNot = Take("NOT"); if (!Take("NULL")) throw Bad(); return row => (row.Values[ord] is DBNull) != isNot; }
            if (mAt >= mTok.Count) throw Bad();
            object value = Literal(mTok[mAt++]);
            if (op == "LIKE")
            {
                string pat = "^" + Regex.Escape(Convert.ToString(value)).Replace("\\*", ".*").Replace("%", ".*").Replace("_", ".") + "$";
                var rx = new Regex(pat, RegexOptions.IgnoreCase | RegexOptions.Singleline);
                return row => !(row.Values[ord] is DBNull) && rx.IsMatch(Convert.ToString(row.Values[ord])) != not;
            }
            Func<int, bool> test;
            switch (op)
            {
                case "=": test = c => c == 0; break;
                case "<>": case "!=": test = c => c != 0; break;
                case "<": test = c => c < 0; break;
                case ">": test = c => c > 0; break;
                case "<=": test = c => c <= 0; break;
                case ">=": test = c => c >= 0; break;
                default: throw Bad();
            }
            return row =>
            {
                object v = row.Values[ord];
                if (v is DBNull || value is DBNull) return (op == "=" && v is DBNull && value is DBNull) || (op == "<>" && (v is DBNull) != (value is DBNull));
                return test(Comparer.Compare(v, value));
            };
        }

        private static object Literal(string t)
        {
            if (t.StartsWith("'")) return t.Substring(1, t.Length - 2).Replace("''", "'");
            if (t.StartsWith("#")) return DateTime.Parse(t.Trim('#'), CultureInfo.InvariantCulture);
            if (string.Equals(t, "NULL", StringComparison.OrdinalIgnoreCase)) return DBNull.Value;
            if (double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out double d)) return d;
            return t;
        }

        // Orders values as ADO compares them: numbers as numbers, dates as dates, text without case.
        internal static readonly IComparer<object> Comparer = new ValueComparer();

        private class ValueComparer : IComparer<object>
        {
            public int Compare(object a, object b)
            {
                if (a is DBNull || a == null) return b is DBNull || b == null ? 0 : -1;
                if (b is DBNull || b == null) return 1;
                if (IsNumber(a) && IsNumber(b)) return Convert.ToDouble(a).CompareTo(Convert.ToDouble(b));
                if (IsNumber(a) && double.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out double db)) return Convert.ToDouble(a).CompareTo(db);
                if (IsNumber(b) && double.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), NumberStyles.Float, CultureInfo.InvariantCulture, out double da)) return da.CompareTo(Convert.ToDouble(b));
                if (a is DateTime || b is DateTime)
                {
                    if (DateTime.TryParse(Convert.ToString(a, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime x)
                        && DateTime.TryParse(Convert.ToString(b, CultureInfo.InvariantCulture), CultureInfo.InvariantCulture, DateTimeStyles.None, out DateTime y))
                        return x.CompareTo(y);
                }
                if (a is bool || b is bool) return Convert.ToBoolean(a).CompareTo(Convert.ToBoolean(b));
                return string.Compare(Convert.ToString(a), Convert.ToString(b), StringComparison.OrdinalIgnoreCase);
            }

            private static bool IsNumber(object o) => o is int || o is long || o is short || o is byte || o is sbyte || o is double || o is float || o is decimal || o is uint || o is ulong || o is ushort;
        }
    }
}
