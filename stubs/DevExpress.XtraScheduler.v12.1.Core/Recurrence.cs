// Stands in for DevExpress 12.1 scheduler core (DevExpress.XtraScheduler.v12.1.Core): the
// recurrence description a recurrence control edits, and the validation result it fills.
using System;

namespace DevExpress.XtraScheduler
{
    public enum RecurrenceType { Daily = 0, Weekly = 1, Monthly = 2, Yearly = 3 }

    [Flags]
    public enum WeekDays
    {
        Sunday = 1, Monday = 2, Tuesday = 4, Wednesday = 8, Thursday = 16, Friday = 32, Saturday = 64,
        WeekendDays = Sunday | Saturday,
        WorkDays = Monday | Tuesday | Wednesday | Thursday | Friday,
        EveryDay = WeekendDays | WorkDays
    }

    public enum WeekOfMonth { None = 0, First = 1, Second = 2, Third = 3, Fourth = 4, Last = 5 }

    public class RecurrenceInfo
    {
        public RecurrenceType Type { get; set; } = RecurrenceType.Daily;
        public WeekDays WeekDays { get; set; } = WeekDays.EveryDay;
        public int Periodicity { get; set; } = 1;
        public int DayNumber { get; set; } = 1;
        public WeekOfMonth WeekOfMonth { get; set; } = WeekOfMonth.None;
    }
}

namespace DevExpress.XtraScheduler.UI
{
    public class ValidationArgs
    {
        public bool Valid { get; set; } = true;
        public string ErrorMessage { get; set; }
        public object Control { get; set; }
    }
}
