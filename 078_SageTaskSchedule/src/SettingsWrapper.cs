/*
 * Flattens a time-based trigger into plain integer fields that callers can read and edit: date
 * parts, start time, trigger kind, and per-kind intervals or bit masks. It also rebuilds start and
 * end DateTime values from those fields. Both constructors fill the fields through
 * LoadTriggerSettings. TriggerWrapper.SetTrigger later reads them back and uses the TriggerType
 * code to choose which trigger class to build. The wrapped trigger is only read here, never
 * changed.
 */
using System;
using Microsoft.Win32.TaskScheduler;

namespace Sage.TaskSchedule
{
    public class SettingsWrapper
    {
        #region Internal Constants
        #region Trigger Flag
        internal const int TASK_TRIGGER_FLAG_HAS_END_DATE = 1;
        #endregion Trigger Flags

        #region Task Trigger Types
        /// <summary>
        /// Codes written to TriggerType by LoadTriggerSettings and matched by
        /// TriggerWrapper.SetTrigger; they are not the library's TaskTriggerType values.
        /// </summary>
        internal const int TASK_TIME_TRIGGER_ONCE = 0;
        internal const int TASK_TIME_TRIGGER_DAILY = 1;
        internal const int TASK_TIME_TRIGGER_WEEKLY = 2;
        internal const int TASK_TIME_TRIGGER_MONTHLYDOW = 4;
        #endregion Task Trigger Types
        #endregion Internal Constants

        #region Public Constructors
        /// <summary>
        /// Creates a one-shot time trigger that starts an hour from now, so settings for a
        /// trigger-less task default to that start.
        /// </summary>
        public SettingsWrapper()
        {
            _trigger = Trigger.CreateTrigger(TaskTriggerType.Time);
            _trigger.StartBoundary = DateTime.Now.AddHours(1);

            LoadTriggerSettings();
        }

        public SettingsWrapper(Trigger trigger)
        {
            _trigger = trigger ?? throw new ArgumentNullException(nameof(trigger));
            LoadTriggerSettings();
        }
        #endregion Public Constructors

        #region Private Methods

        /// <summary>
        /// Seconds are dropped: a start at 14:37:20 gives StartHour 14 and StartMinute 37.
        /// Round-tripping through GetStartBoundary therefore yields 14:37:00.
        /// </summary>
        private void LoadTriggerSettings()
        {
            BeginYear = _trigger.StartBoundary.Year;
            BeginMonth = _trigger.StartBoundary.Month;
            BeginDay = _trigger.StartBoundary.Day;
            EndYear = _trigger.EndBoundary.Year;
            EndMonth = _trigger.EndBoundary.Month;
            EndDay = _trigger.EndBoundary.Day;
            StartHour = _trigger.StartBoundary.TimeOfDay.Hours;
            StartMinute = _trigger.StartBoundary.TimeOfDay.Minutes;

            // Only daily, weekly and monthly day-of-week triggers keep their extra fields. Every
            // other trigger type, including plain time triggers, is reported as ONCE, and its
            // type-specific settings are not captured.
            switch (_trigger.TriggerType)
            {
                case TaskTriggerType.Daily:
                    TriggerType = TASK_TIME_TRIGGER_DAILY;
                    TypeDailyDaysInterval = ((DailyTrigger)_trigger).DaysInterval;
                    break;

                case TaskTriggerType.Weekly:
                    TriggerType = TASK_TIME_TRIGGER_WEEKLY;
                    TypeWeeklyWeeksInterval = ((WeeklyTrigger)_trigger).WeeksInterval;
                    // The flag enums are narrowed to short and kept as bit masks;
                    // TriggerWrapper.SetTrigger casts them back to the library enums.
                    TypeWeeklyDaysOfTheWeek = (short)((WeeklyTrigger)_trigger).DaysOfWeek;
                    break;

                case TaskTriggerType.MonthlyDOW:
                    TriggerType = TASK_TIME_TRIGGER_MONTHLYDOW;
                    TypeMonthlyDOWWhichWeek = (short)((MonthlyDOWTrigger)_trigger).WeeksOfMonth;
                    TypeMonthlyDOWDaysOfTheWeek = (short)((MonthlyDOWTrigger)_trigger).DaysOfWeek;
                    TypeMonthlyDOWMonths = (short)((MonthlyDOWTrigger)_trigger).MonthsOfYear;
                    break;

                default:
                    TriggerType = TASK_TIME_TRIGGER_ONCE;
                    break;
            }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// A BeginYear of 0 marks an unset start and yields DateTime.MinValue. Otherwise the date
        /// is rebuilt and the hours and minutes are added, e.g. 14 and 37 give 14:37 on that day. A
        /// month or day outside the valid range makes the DateTime constructor throw.
        /// </summary>
        public DateTime GetStartBoundary()
        {
            if (BeginYear == 0)
                return DateTime.MinValue;

            DateTime start = new DateTime(BeginYear, BeginMonth, BeginDay);
            start = start.AddHours(StartHour);
            start = start.AddMinutes(StartMinute);

            return start;
        }

        public DateTime GetEndBoundary()
        {
            // The end is set to the last second of EndDay so the whole end day is included. An
            // EndYear of 0 means no end and gives DateTime.MaxValue.
            return EndYear == 0 ? DateTime.MaxValue : new DateTime(EndYear, EndMonth, EndDay, 23, 59, 59);
        }
        #endregion

        #region Public Properties
        public int BeginYear { get; set; }

        public int BeginMonth { get; set; }

        public int BeginDay { get; set; }

        public int EndYear { get; set; }

        public int EndMonth { get; set; }

        public int EndDay { get; set; }

        public int StartHour { get; set; }

        public int StartMinute { get; set; }

        public int Flags { get; set; }

        #region Task Trigger Type Properties
        public int TriggerType { get; set; }

        public short TypeDailyDaysInterval { get; set; }

        public short TypeWeeklyWeeksInterval { get; set; }

        public short TypeWeeklyDaysOfTheWeek { get; set; }

        public short TypeMonthlyDOWWhichWeek { get; set; }

        public short TypeMonthlyDOWDaysOfTheWeek { get; set; }

        public short TypeMonthlyDOWMonths { get; set; }
        #endregion
        #endregion

        #region Private Data Members
        Trigger _trigger;
        #endregion
    }
}
