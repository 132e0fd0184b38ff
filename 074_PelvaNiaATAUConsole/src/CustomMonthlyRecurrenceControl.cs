using DevExpress.Xpf.Core;
using DevExpress.Xpf.Core.Native;
using DevExpress.Xpf.Scheduler.UI;
using DevExpress.XtraScheduler;
using DevExpress.XtraScheduler.UI;
using PelvaNia.AT_AU.Util.Resources;
using System.Collections.Generic;
using System.Windows;

namespace PelvaNia.AT_AU.Console
{
	/// <summary>
	/// Monthly recurrence: day N of every M months (MonthlyRecurrenceType None), or the 1st to
	/// last given week day of every M months (MonthlyRecurrenceType is then that week of the month).
	/// </summary>
	[DevExpress.Utils.ToolboxTabName("DX.12.1.WPF: Scheduling"), DXToolboxBrowsable]
	public partial class CustomMonthlyRecurrenceControl : RecurrenceControlBase
	{
		public static readonly DependencyProperty RecurrenceInfoProperty;

		protected const int DefaultPeriodicity = 1;

		protected const WeekDays DefaultWeekDays = WeekDays.Monday;

		private WeekOfMonth monthlyRecurrenceType = WeekOfMonth.None;

		static CustomMonthlyRecurrenceControl()
		{
			RecurrenceInfoProperty = DependencyPropertyHelper.RegisterProperty<CustomMonthlyRecurrenceControl, RecurrenceInfo>("RecurrenceInfo", (RecurrenceInfo)null, delegate(CustomMonthlyRecurrenceControl d, DependencyPropertyChangedEventArgs<RecurrenceInfo> e)
			{
				d.RaiseOnPropertyChange("WeekDays");
				d.RaiseOnPropertyChange("Periodicity");
				d.RaiseOnPropertyChange("DayNumber");
				d.RaiseOnPropertyChange("WeekOfMonth");
			}, (CoercePropertyValueCallback<CustomMonthlyRecurrenceControl, RecurrenceInfo>)null);
		}

		public CustomMonthlyRecurrenceControl()
		{
			InitializeComponent();
			cbWeekOfMonth.ItemsSource = new List<CustomMonthlyRecurrenceControl_WeekOfMonthWrapper>
			{
				new CustomMonthlyRecurrenceControl_WeekOfMonthWrapper { Value = WeekOfMonth.First, DisplayName = Localization.GetString("Form_WeekOfMonthFirst") },
				new CustomMonthlyRecurrenceControl_WeekOfMonthWrapper { Value = WeekOfMonth.Second, DisplayName = Localization.GetString("Form_WeekOfMonthSecond") },
				new CustomMonthlyRecurrenceControl_WeekOfMonthWrapper { Value = WeekOfMonth.Third, DisplayName = Localization.GetString("Form_WeekOfMonthThird") },
				new CustomMonthlyRecurrenceControl_WeekOfMonthWrapper { Value = WeekOfMonth.Fourth, DisplayName = Localization.GetString("Form_WeekOfMonthFourth") },
				new CustomMonthlyRecurrenceControl_WeekOfMonthWrapper { Value = WeekOfMonth.Last, DisplayName = Localization.GetString("Form_WeekOfMonthLast") }
			};
			rbDayNumber.IsChecked = true;
		}

		public RecurrenceInfo RecurrenceInfo
		{
			get { return (RecurrenceInfo)GetValue(RecurrenceInfoProperty); }
			set { SetValue(RecurrenceInfoProperty, value); }
		}

		/// <summary>Reads and writes go through RecurrenceInfo; with none the getter reports 1.</summary>
		public int Periodicity
		{
			get { return RecurrenceInfo == null ? DefaultPeriodicity : RecurrenceInfo.Periodicity; }
			set
			{
				if (RecurrenceInfo == null)
					return;
				RecurrenceInfo.Periodicity = value;
				RaiseOnPropertyChange("Periodicity");
			}
		}

		public WeekDays WeekDays
		{
			get { return RecurrenceInfo == null ? DefaultWeekDays : RecurrenceInfo.WeekDays; }
			set
			{
				if (RecurrenceInfo == null)
					return;
				RecurrenceInfo.WeekDays = value;
				RaiseOnPropertyChange("WeekDays");
			}
		}

		public int DayNumber
		{
			get { return RecurrenceInfo == null ? 1 : RecurrenceInfo.DayNumber; }
			set
			{
				if (RecurrenceInfo == null)
					return;
				RecurrenceInfo.DayNumber = value;
				RaiseOnPropertyChange("DayNumber");
			}
		}

		/// <summary>A week other than None also makes the week of the month the recurrence type.</summary>
		public WeekOfMonth WeekOfMonth
		{
			get { return RecurrenceInfo == null ? WeekOfMonth.None : RecurrenceInfo.WeekOfMonth; }
			set
			{
				if (RecurrenceInfo == null)
					return;
				RecurrenceInfo.WeekOfMonth = value;
				if (value != WeekOfMonth.None)
					MonthlyRecurrenceType = value;
				RaiseOnPropertyChange("WeekOfMonth");
			}
		}

		/// <summary>None: by day number; otherwise by week of the month.</summary>
		public WeekOfMonth MonthlyRecurrenceType
		{
			get { return monthlyRecurrenceType; }
			set
			{
				monthlyRecurrenceType = value;
				rbDayNumber.IsChecked = value == WeekOfMonth.None;
				rbWeekOfMonth.IsChecked = value != WeekOfMonth.None;
			}
		}

		private void DayNumber_Checked(object sender, RoutedEventArgs e)
		{
			MonthlyRecurrenceType = WeekOfMonth.None;
			WeekOfMonth = WeekOfMonth.None;
		}

		private void WeekOfMonth_Checked(object sender, RoutedEventArgs e)
		{
			WeekOfMonth = MonthlyRecurrenceType == WeekOfMonth.None ? WeekOfMonth.First : MonthlyRecurrenceType;
		}

		protected override void ValidateValues(ValidationArgs args)
		{
			base.Validator.ValidateWeekCount(args, spinMonthCount, spinMonthCount.EditValue);
			if (MonthlyRecurrenceType != WeekOfMonth.None)
				base.Validator.ValidateDayOfWeek(args, weekDaysCheckEdit, WeekDays);
		}

		protected override void OnIsReadOnlyChanged(bool oldValue, bool newValue)
		{
			base.OnIsReadOnlyChanged(oldValue, newValue);
			spinDayNumber.IsReadOnly = spinMonthCount.IsReadOnly = newValue;
			rbDayNumber.IsEnabled = rbWeekOfMonth.IsEnabled = cbWeekOfMonth.IsEnabled = !newValue;
			brdWeekDays.IsHitTestVisible = !newValue;
		}
	}
}
