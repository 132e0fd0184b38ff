/*
 * Single-token eaters: each TryEat inspects the start of the remaining query text and reports in
 * an EatResult whether it matched and which characters it took. It also stores that result and
 * portion on the eater itself, so after a successful call the instance stands for one token.
 * Punctuation eaters take one character. Comparator and Table take longer text and check the
 * character that follows, so they do not take the start of a longer word, while the keyword eaters
 * delegate their test to Utilities.IsBeginMatchAndFollowedByWhiteSpace. PatternParser checks
 * several of these classes by exact type and reads AteResult for its error messages.
 */
namespace SQL_Planner
{
    using System;
    using System.Collections.Generic;
    using SQL_Planner.Interfaces;
    using SQL_Planner.SQL_Token_Types;

    /// <summary>
    /// Indexes SQLDinner[0] without a length check, so it needs non-empty input; the same holds for
    /// CloseSquareBracket, Comma, OpenRoundBracket, OpenSquareBracket and Period.
    /// </summary>
    class CloseRoundBracket : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            // Starting from "" means a failed eat leaves an empty portion, not null, on both the
            // result and the eater.
            eatResult.AtePortion = "";

            if (SQLDinner[0].ToString() == ")")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            // Stored even on failure, so a failed call overwrites an earlier success on the same
            // instance with AteSomething false and an empty portion.
            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }

        /// <summary>
        /// Fixed text, returned whether or not anything was eaten.
        /// </summary>
        public override string ToString()
        {
            return ")";
        }

    }

    /// <summary>
    /// Has no ToString override, so unlike the round brackets it prints as its type name.
    /// </summary>
    class CloseSquareBracket : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (SQLDinner[0].ToString() == "]")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// PatternParser uses Comma to end a SELECT-list alias and afterwards removes every Comma by
    /// exact type.
    /// </summary>
    class Comma : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (SQLDinner[0].ToString() == ",")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }

        public override string ToString()
        {
            return ",";
        }

    }

    public class Comparator : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            // The list is checked in order, so the two-character operators are tried before <, >
            // and =. For "<=5", begin is "<" and beginIN is "<=", and "<=" is met first, so two
            // characters are eaten.
            List<string> beginMatch = new List<string>();
            beginMatch.Add("<=");
            beginMatch.Add(">=");
            beginMatch.Add("<>");
            beginMatch.Add("<");
            beginMatch.Add(">");
            beginMatch.Add("=");
            beginMatch.Add("IN");
            beginMatch.Add("LIKE");

            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            string begin = "";
            string beginIN = "";
            string beginLIKE = "";

            // Each length check leaves its string empty for short input; an empty SQLDinner
            // therefore matches nothing.
            if (SQLDinner.Length > 0)
            {
                begin = SQLDinner[0].ToString().ToUpper();
            }

            if (SQLDinner.Length > 1)
            {
                // beginIN serves both the two-character operators and IN. It is blanked only when
                // the two characters are IN followed by a non-whitespace character, so "INNER" and
                // "IN(" are not eaten, while "IN " and IN at the end of the input are.
                beginIN = SQLDinner.Substring(0, 2).ToUpper();
                if (beginIN == "IN" && SQLDinner.Length > 2)
                {
                    var nextCharOfIN = SQLDinner.Substring(2, 1);
                    if (nextCharOfIN != " " && nextCharOfIN != "\r" && nextCharOfIN != "\n" && nextCharOfIN != "\t")
                    {
                        beginIN = "";
                    }
                }
            }

            if (SQLDinner.Length > 3)
            {
                // Same rule for LIKE: "LIKEWISE" is rejected, while "LIKE " or LIKE ending the
                // input is accepted.
                beginLIKE = SQLDinner.Substring(0, 4).ToUpper();
                if (beginLIKE == "LIKE" && SQLDinner.Length > 4)
                {
                    var nextCharOfLIKE = SQLDinner.Substring(4, 1);
                    if (nextCharOfLIKE != " " && nextCharOfLIKE != "\r" && nextCharOfLIKE != "\n" && nextCharOfLIKE != "\t")
                    {
                        beginLIKE = "";
                    }
                }
            }

            foreach (var item in beginMatch)
            {
                if (begin == item || beginIN == item || beginLIKE == item)
                {
                    eatResult.AteSomething = true;
                    // The length comes from the matched entry and the substring keeps the input's
                    // casing; for "like x" four characters are taken.
                    eatResult.AtePortion = SQLDinner.Substring(0, item.Length);
                    break;
                }
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }

        public override string ToString()
        {
            // Uppercases the stored portion, so "like" prints as LIKE.
            return this.AtePortion.ToUpper();
        }
    }

    /// <summary>
    /// On success takes exactly four characters, the keyword's length, keeping the input's casing.
    /// </summary>
    class FROM : Interfaces.ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("FROM", SQLDinner))
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 4);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Same scheme as FROM, taking six characters on a match.
    /// </summary>
    class SELECT : Interfaces.ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("SELECT", SQLDinner))
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 6);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Same scheme as FROM, taking five characters on a match.
    /// </summary>
    class WHERE : Interfaces.ISQLEater, IKeyword
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (Utilities.IsBeginMatchAndFollowedByWhiteSpace("WHERE", SQLDinner))
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 5);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// PatternParser lets OpenRoundBracket and CloseRoundBracket through validation by exact type.
    /// </summary>
    class OpenRoundBracket : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (SQLDinner[0].ToString() == "(")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }

        public override string ToString()
        {
            return "(";
        }

    }

    /// <summary>
    /// Mirrors CloseSquareBracket for "[" and also has no ToString override.
    /// </summary>
    class OpenSquareBracket : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (SQLDinner[0].ToString() == "[")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Empty input gives no match here because begin stays "".
    /// </summary>
    class Operator : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            string begin = "";

            if (SQLDinner.Length > 0)
            {
                begin = SQLDinner[0].ToString();
            }

            if (begin == "+" || begin == "-" || begin == "*" || begin == "/")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }

        public override string ToString()
        {
            // Returns the eaten portion, which is "" after a failed eat.
            return AtePortion;
        }
    }

    /// <summary>
    /// Matches "." only.
    /// </summary>
    class Period : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            if (SQLDinner[0].ToString() == ".")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Eats exactly one space, tab, carriage return or line feed per call, so a run of whitespace
    /// takes one call per character.
    /// </summary>
    class WhiteSpace : ISQLEater
    {
        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            string begin = "";

            if (SQLDinner.Length > 0)
            {
                begin = SQLDinner[0].ToString();
            }

            if (begin == " " || begin == "\t" || begin == "\r" || begin == "\n")
            {
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, 1);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

    /// <summary>
    /// Matches the table name given at construction, compared case-insensitively.
    /// </summary>
    class Table : ISQLEater
    {
        private string Name { get; set; }
        private Field[] Fields { get; set; }

        public Table(string tableName)
        {
            this.Name = tableName;
        }

        public EatResult TryEat(string SQLDinner)
        {
            EatResult eatResult = new EatResult();
            eatResult.Eater = this;
            eatResult.AteSomething = false;
            eatResult.AtePortion = "";

            // The name must not be followed by an identifier character, so a table named T does
            // not eat the start of "TABLE".
            if (SQLDinner.ToUpper().IndexOf(this.Name.ToUpper()) == 0
                && (SQLDinner.Length == this.Name.Length
                    || !(char.IsLetterOrDigit(SQLDinner[this.Name.Length]) || SQLDinner[this.Name.Length] == '_')))
            {
                // Example: with Name "T" and input "t.F", the name is found at index 0 and "." is
                // not a letter, digit or underscore, so AtePortion is "t" in the input's casing.
                eatResult.AteSomething = true;
                eatResult.AtePortion = SQLDinner.Substring(0, this.Name.Length);
            }

            this.AtePortion = eatResult.AtePortion;
            this.AteResult = eatResult;

            return eatResult;
        }

        public EatResult AteResult
        {
            get;
            set;
        }

        public string AtePortion
        {
            get;
            set;
        }
    }

}
