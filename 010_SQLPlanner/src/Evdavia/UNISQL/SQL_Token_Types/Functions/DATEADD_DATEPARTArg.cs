using System;
using SQL_Planner;

namespace Evdavia.UNISQL.SQL_Token_Types.Functions
{
	// DATEADD_DATEPARTArg
	public class DATEADD_DATEPARTARG : SQL_Planner.Interfaces.ISQLEater, SQL_Planner.Interfaces.IArgument, SQL_Planner.Interfaces.IOperand
	{
		/// <summary>
		/// Unlike the function rules, this compares the whole input rather than a prefix, and the
		/// compare is case-sensitive. "month" matches, but "Month" and "month," do not. A null
		/// input matches no case and gives no match.
		/// </summary>
		public EatResult TryEat(string SQLDinner)
		{
			EatResult r = new EatResult();
			r.Eater = this;
			r.AteSomething = false;
			r.AtePortion = "";

			bool Found = false;
			// Each date part is listed with its short forms. weekday and dw are not accepted here,
			// unlike DATEPART_DATEPARTARG.
			switch (SQLDinner)
			{
				case "year": Found = true; break;
				case "yyyy": Found = true; break;
				case "yy": Found = true; break;

				case "quarter": Found = true; break;
				case "qq": Found = true; break;
				case "q": Found = true; break;

				case "month": Found = true; break;
				case "mm": Found = true; break;
				case "m": Found = true; break;

				case "dayofyear": Found = true; break;
				case "dy": Found = true; break;
				case "y": Found = true; break;

				case "day": Found = true; break;
				case "dd": Found = true; break;
				case "d": Found = true; break;

				case "week": Found = true; break;
				case "wk": Found = true; break;
				case "ww": Found = true; break;

				case "hour": Found = true; break;
				case "hh": Found = true; break;

				case "minute": Found = true; break;
				case "mi": Found = true; break;
				case "n": Found = true; break;

				case "second": Found = true; break;
				case "ss": Found = true; break;
				case "s": Found = true; break;

				case "millisecond": Found = true; break;
				case "ms": Found = true; break;
			}

			if (Found)
			{
				r.AteSomething = true;
				// The whole input becomes the eaten portion, kept exactly as written.
				r.AtePortion = SQLDinner;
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

		//<summary>
		//<para>ToString that describes this eater in a friendly way that can be displayed to a user (informational)</para>
		//</summary>
		public override string ToString()
		{
			// Returns "" after a failed call, and null before any call, since AtePortion starts
			// unset.
			return AtePortion;
		}

		//<summary>
		//<para>The alias that this object should produce in the SELECT</para>
		//</summary>
		public string Alias { get; set; }
	}
}
