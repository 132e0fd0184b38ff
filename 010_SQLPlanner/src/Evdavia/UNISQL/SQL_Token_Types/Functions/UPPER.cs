using System;
using SQL_Planner;

namespace Evdavia.UNISQL.SQL_Token_Types.Functions
{
	// UPPER
	public class UPPER : SQL_Planner.Interfaces.ISQLEater, SQL_Planner.Interfaces.IFunction1Arg, SQL_Planner.Interfaces.IFunction
	{
		/// <summary>
		/// Matches only when the text starts with "UPPER(" in any letter case. "UPPER (" with a
		/// space does not match, and null input throws at the length check.
		/// </summary>
		public EatResult TryEat(string SQLDinner)
		{
			EatResult r = new EatResult();
			r.Eater = this;
			r.AteSomething = false;
			r.AtePortion = "";

			if (SQLDinner.Length >= 6 && string.Compare(SQLDinner.Substring(0, 6), "UPPER(", true) == 0)
			{
				r.AteSomething = true;
				// The bracket must be present but is not eaten. "upper(s)" gives AtePortion
				// "upper" in the input's casing.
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
			// The name is kept unchanged in the target dialect.
			return "UPPER";
		}
	}
}
