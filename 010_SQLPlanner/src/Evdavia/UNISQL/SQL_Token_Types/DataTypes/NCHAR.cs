using System;
using SQL_Planner;

namespace Evdavia.UNISQL.SQL_Token_Types.DataTypes
{
	// NCHAR
	public class NCHAR : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType_1Dimension, Interfaces.IDataType
	{
		/// <summary>
		/// TryEat never sets Size or HasSize. They keep whatever the caller assigns, which is 0 and
		/// false by default.
		/// </summary>
		public int Size { get; set; }
		public bool HasSize { get; set; }

		public EatResult TryEat(string SQLDinner)
		{
			EatResult r = new EatResult();
			r.Eater = this;
			r.AteSomething = false;
			r.AtePortion = "";

			if (SQLDinner.Length >= 5 && SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma( "NCHAR", SQLDinner))
			{
				r.AteSomething = true;
				// Only the five-letter keyword is eaten. A following "(20)" is left for the
				// caller.
				r.AtePortion = SQLDinner.Substring(0, 5);
			}

			AtePortion = r.AtePortion;
			AteResult = r;

			return r;
		}

		//<summary>
		//<para>Object will be irrelevant after any Tryeat() method returns</para>
		//<para />
		//<para>Will only be of interest immediately after a Tryeat() Eater fails or succeeds</para>
		//</summary>
		public EatResult AteResult { get; set; }

		//<summary>
		//<para>AtePortion should be set by the Eater after an Eat call as follows:</para>
		//<para>l = X.IndexOf(' ');</para>
		//<para>X.AtePortion = X.SQLDinner.Substring(0, l);</para>
		//<para>X.SQLDinner = X.SQLDinner.Substring(l + 1);</para>
		//<para></para>
		//<para>The eating need not be whitespace-terminated, could be delimited by brackets, question marks, etc</para>
		//</summary>
		public string AtePortion { get; set; }

		public override string ToString()
		{
			// With HasSize true and Size 20 this gives "NCHAR (20)", the same text CHAR produces.
			// With HasSize false, Size is dropped.
			return "NCHAR" + (HasSize ? string.Format(" ({0})", Size.ToString()) : "");
		}
	}
}
