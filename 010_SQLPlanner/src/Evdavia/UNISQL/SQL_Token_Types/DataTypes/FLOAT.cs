using System;
using SQL_Planner;

namespace Evdavia.UNISQL.SQL_Token_Types.DataTypes
{
	// FLOAT
	public class FLOAT : SQL_Planner.Interfaces.ISQLEater, Interfaces.IDataType
	{
		/// <summary>
		/// Size and HasSize are never set by TryEat and never read by ToString.
		/// </summary>
		public int Size { get; set; }
		public bool HasSize { get; set; }

		public EatResult TryEat(string SQLDinner)
		{
			EatResult r = new EatResult();
			r.Eater = this;
			r.AteSomething = false;
			r.AtePortion = "";

			// The keyword test is left to Utilities. The length guard keeps the Substring below
			// within range, five characters for FLOAT.
			if (SQLDinner.Length >= 5 && SQL_Planner.Utilities.IsBeginMatchAndFollowedByWhiteSpaceOrRoundBracketOrComma( "FLOAT", SQLDinner))
			{
				r.AteSomething = true;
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
			// The output is always "FLOAT", whatever Size holds.
			return "FLOAT";
		}
	}
}
