using DevExpress.Xpf.Core;
using DevExpress.Xpf.Core.Native;
using DevExpress.Xpf.Scheduler.UI;
using DevExpress.XtraScheduler;
using DevExpress.XtraScheduler.UI;
using System.Windows;

namespace PelvaNia.AT_AU.Console
{
	/// <summary>
	/// Daily recurrence: every N days, or every weekday (WeekDays then holds the work days).
	/// </summary>
	[DevExpress.Utils.ToolboxTabName("DX.12.1.WPF: Scheduling"), DXToolboxBrowsable]
	public partial class CustomDailyRecurrenceControl : RecurrenceControlBase
	{
		public static readonly DependencyProperty RecurrenceInfoProperty;

		protected const int DefaultPeriodicity = 1;

		protected const WeekDays DefaultWeekDays = WeekDays.EveryDay;

		static CustomDailyRecurrenceControl()
		{
			RecurrenceInfoProperty = DependencyPropertyHelper.RegisterProperty<CustomDailyRecurrenceControl, RecurrenceInfo>("RecurrenceInfo", (RecurrenceInfo)null, delegate(CustomDailyRecurrenceControl d, DependencyPropertyChangedEventArgs<RecurrenceInfo> e)
			{
				d.OnRecurrenceInfoChanged();
			}, (CoercePropertyValueCallback<CustomDailyRecurrenceControl, RecurrenceInfo>)null);
		}

		public CustomDailyRecurrenceControl()
		{
			InitializeComponent();
		}

		private void OnRecurrenceInfoChanged()
		{
			ShowWeekDays();
			RaiseOnPropertyChange("WeekDays");
			RaiseOnPropertyChange("Periodicity");
		}

		public RecurrenceInfo RecurrenceInfo
		{
			get { return (RecurrenceInfo)GetValue(RecurrenceInfoProperty); }
			set { SetValue(RecurrenceInfoProperty, value); }
		}

		/// <summary>With no RecurrenceInfo the getter reports 1 and writes are ignored.</summary>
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

		/// <summary>With no RecurrenceInfo the getter reports every day and writes are ignored.</summary>
		public WeekDays WeekDays
		{
			get { return RecurrenceInfo == null ? DefaultWeekDays : RecurrenceInfo.WeekDays; }
			set
			{
				if (RecurrenceInfo == null)
					return;
				RecurrenceInfo.WeekDays = value;
				ShowWeekDays();
				RaiseOnPropertyChange("WeekDays");
			}
		}

		private void ShowWeekDays()
		{
			rbWorkDays.IsChecked = WeekDays == WeekDays.WorkDays;
			rbEveryDays.IsChecked = WeekDays != WeekDays.WorkDays;
		}

		private void EveryDays_Checked(object sender, RoutedEventArgs e)
		{
			WeekDays = WeekDays.EveryDay;
		}

		private void WorkDays_Checked(object sender, RoutedEventArgs e)
		{
			WeekDays = WeekDays.WorkDays;
		}

		protected override void ValidateValues(ValidationArgs args)
		{
			base.Validator.ValidateWeekCount(args, spinDailyDaysCount, spinDailyDaysCount.EditValue);
		}

		protected override void OnIsReadOnlyChanged(bool oldValue, bool newValue)
		{
			base.OnIsReadOnlyChanged(oldValue, newValue);
			spinDailyDaysCount.IsReadOnly = newValue;
			rbEveryDays.IsEnabled = rbWorkDays.IsEnabled = !newValue;
		}
	}
}
