// Stands in for DevExpress WPF 12.1 scheduler UI (DevExpress.Xpf.Scheduler.v12.1): the base of the
// recurrence editors, its validator, and the week-day check list.
using System;
using System.ComponentModel;
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using DevExpress.XtraScheduler;
using DevExpress.XtraScheduler.UI;

namespace DevExpress.Xpf.Scheduler.UI
{
    public class RecurrenceControlBase : UserControl, INotifyPropertyChanged
    {
        public static readonly DependencyProperty IsReadOnlyProperty = DependencyProperty.Register("IsReadOnly", typeof(bool), typeof(RecurrenceControlBase),
            new PropertyMetadata(false, (d, e) => ((RecurrenceControlBase)d).OnIsReadOnlyChanged((bool)e.OldValue, (bool)e.NewValue)));

        public event PropertyChangedEventHandler PropertyChanged;

        public bool IsReadOnly { get { return (bool)GetValue(IsReadOnlyProperty); } set { SetValue(IsReadOnlyProperty, value); } }

        protected RecurrenceValidator Validator { get; } = new RecurrenceValidator();

        protected void RaiseOnPropertyChange(string propertyName)
        {
            if (PropertyChanged != null)
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
        }

        protected virtual void ValidateValues(ValidationArgs args) { }

        protected virtual void OnIsReadOnlyChanged(bool oldValue, bool newValue) { }
    }

    /// <summary>Marks the arguments invalid, naming the control, when a value can't be used.</summary>
    public class RecurrenceValidator
    {
        public void ValidateWeekCount(ValidationArgs args, object control, object value)
        {
            int count;
            if (!int.TryParse(Convert.ToString(value, CultureInfo.CurrentCulture), out count) || count < 1)
                Fail(args, control, "The number of weeks must be a whole number of at least 1.");
        }

        public void ValidateDayOfWeek(ValidationArgs args, object control, WeekDays weekDays)
        {
            if ((weekDays & WeekDays.EveryDay) == 0)
                Fail(args, control, "At least one day of the week must be chosen.");
        }

        private static void Fail(ValidationArgs args, object control, string message)
        {
            if (!args.Valid)
                return;
            args.Valid = false;
            args.ErrorMessage = message;
            args.Control = control;
        }
    }

    /// <summary>One check box per day of the week; WeekDays holds the checked days.</summary>
    public class WeekDaysCheckEdit : WrapPanel
    {
        public static readonly DependencyProperty WeekDaysProperty = DependencyProperty.Register("WeekDays", typeof(WeekDays), typeof(WeekDaysCheckEdit),
            new FrameworkPropertyMetadata((WeekDays)0, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault, (d, e) => ((WeekDaysCheckEdit)d).ShowDays()));

        public WeekDaysCheckEdit()
        {
            string[] names = CultureInfo.CurrentCulture.DateTimeFormat.DayNames;
            for (int day = 0; day < 7; day++)
            {
                var box = new CheckBox { Content = names[day], Tag = (WeekDays)(1 << day), Margin = new Thickness(0, 0, 8, 4) };
                box.Click += (s, e) => ReadDays();
                Children.Add(box);
            }
        }

        public WeekDays WeekDays { get { return (WeekDays)GetValue(WeekDaysProperty); } set { SetValue(WeekDaysProperty, value); } }

        private void ShowDays()
        {
            foreach (CheckBox box in Children)
                box.IsChecked = (WeekDays & (WeekDays)box.Tag) != 0;
        }

        private void ReadDays()
        {
            WeekDays days = 0;
            foreach (CheckBox box in Children)
                if (box.IsChecked == true)
                    days |= (WeekDays)box.Tag;
            WeekDays = days;
        }
    }
}
