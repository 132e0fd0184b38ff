/*
 * Reads and replaces the trigger of a task definition through its TriggerCollection. GetSettings
 * turns the current trigger, or a default time trigger an hour ahead, into a SettingsWrapper.
 * SetTrigger does the reverse: it builds a trigger of the kind coded in TriggerType and makes it
 * the only trigger in the collection.
 */
using System;
using Microsoft.Win32.TaskScheduler;
using static Sage.TaskSchedule.SettingsWrapper;

namespace Sage.TaskSchedule
{
    public class TriggerWrapper
    {
        #region Constructors
        public TriggerWrapper(TriggerCollection collection)
        {
            _collection = collection ?? throw new ArgumentNullException(nameof(collection));
        }

        /// <summary>
        /// Used for a trigger already present in the collection.
        /// </summary>
        public TriggerWrapper(TriggerCollection collection, Trigger trigger)
        {
            _collection = collection ?? throw new ArgumentNullException(nameof(collection));
            _trigger = trigger ?? throw new ArgumentNullException(nameof(trigger));
        }
        #endregion

        #region Public Methods
        public SettingsWrapper GetSettings()
        {
            return _trigger != null ?
                new SettingsWrapper(_trigger) :
                new SettingsWrapper();
        }

        public void SetTrigger(SettingsWrapper settings)
        {
            if (settings == null)
                throw new ArgumentNullException(nameof(settings));

            // The collection is cleared before the new trigger is built, so the task ends up with
            // at most this one trigger. If a trigger constructor below throws, the collection
            // stays empty.
            _collection.Clear();

            // A TriggerType matching no case leaves _trigger at its earlier value, and that value
            // is what gets added.
            switch (settings.TriggerType)
            {
                case TASK_TIME_TRIGGER_ONCE:
                    // A one-time trigger takes only the start, so the end fields are not used.
                    _trigger = new TimeTrigger(settings.GetStartBoundary());
                    break;

                case TASK_TIME_TRIGGER_DAILY:
                    // Boundaries come from GetStartBoundary and GetEndBoundary, so an EndYear of 0
                    // produces a trigger with no end.
                    _trigger = new DailyTrigger(settings.TypeDailyDaysInterval)
                    {
                        StartBoundary = settings.GetStartBoundary(),
                        EndBoundary = settings.GetEndBoundary()
                    };
                    break;

                case TASK_TIME_TRIGGER_WEEKLY:
                    _trigger = new WeeklyTrigger(
                        (DaysOfTheWeek)settings.TypeWeeklyDaysOfTheWeek,
                        settings.TypeWeeklyWeeksInterval)
                    {
                        StartBoundary = settings.GetStartBoundary(),
                        EndBoundary = settings.GetEndBoundary()
                    };
                    break;

                case TASK_TIME_TRIGGER_MONTHLYDOW:
                    _trigger = new MonthlyDOWTrigger(
                        (DaysOfTheWeek)settings.TypeMonthlyDOWDaysOfTheWeek,
                        (MonthsOfTheYear)settings.TypeMonthlyDOWMonths,
                        (WhichWeek)settings.TypeMonthlyDOWWhichWeek)
                    {
                        StartBoundary = settings.GetStartBoundary(),
                        EndBoundary = settings.GetEndBoundary()
                    };
                    break;
            }

            _collection.Add(_trigger);
        }
        #endregion

        #region Private Data Members
        readonly TriggerCollection _collection;
        Trigger _trigger;
        #endregion
    }
}
