using System;
using SQL_Planner;

namespace Evdavia.UNISQL.SQL_Token_Types.DataTypes
{
	// DECIMAL
	public class DECIMAL : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType_2Dimension, Interfaces.IDataType
	{
		/// <summary>
		/// TryEat never sets Size, Precision or HasSize. They keep whatever the caller assigns,
		/// which is 0 and false by default.
		/// </summary>
		public int Size { get; set; }
		public int Precision { get; set; }
		public bool HasSize { get; set; }

		public EatResult TryEat(string SQLDinner)
		{
			EatResult r = new EatResult();
			r.Eater = this;
			r.AteSomething = false;
			r.AtePortion = "";

			if (SQLDinner.Length >= 7 && SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma( "DECIMAL", SQLDinner))
			{
				r.AteSomething = true;
				// Only the seven-letter keyword is eaten. A following "(10,2)" is left for the
				// caller.
				r.AtePortion = SQLDinner.Substring(0, 7);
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
			// DECIMAL is written out as NUMERIC. With HasSize true, Size 10 and Precision 2 give
			// "NUMERIC (10,2)", with a space before the bracket.
			return "NUMERIC" + (HasSize ? string.Format(" ({0},{1})", Size.ToString(), Precision.ToString() ) : "");
		}
	}
}
