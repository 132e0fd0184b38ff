/*
 * Pairs a scheduler WeekOfMonth value with the text shown for it in a list.
 */
using DevExpress.XtraScheduler;


namespace PelvaNia.AT_AU.Console
{
	public class CustomMonthlyRecurrenceControl_WeekOfMonthWrapper
	{
		public WeekOfMonth Value { get; set; }
		public string DisplayName { get; set; }
	}
}
