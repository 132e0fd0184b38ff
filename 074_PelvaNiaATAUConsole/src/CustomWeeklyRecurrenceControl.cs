/*
 * Weekly recurrence editor for the DevExpress WPF scheduler that works on a RecurrenceInfo bound
 * through a dependency property. Periodicity and WeekDays read and write straight through to that
 * object and fall back to defaults while it is null. Each time the bound object is replaced,
 * change notifications are raised for both properties so the week-count spinner and weekday checks
 * rebind. Validation and read-only handling act on named child controls declared in the XAML part.
 */
using DevExpress.Xpf.Core;
using DevExpress.Xpf.Core.Native;
using DevExpress.Xpf.Scheduler.UI;
using DevExpress.XtraScheduler;
using DevExpress.XtraScheduler.UI;
using System.Windows;

namespace PelvaNia.AT_AU.Console
{
	[DevExpress.Utils.ToolboxTabName("DX.12.1.WPF: Scheduling"), DXToolboxBrowsable]
	public partial class CustomWeeklyRecurrenceControl : RecurrenceControlBase
	{
		public static readonly DependencyProperty RecurrenceInfoProperty;

		protected const int DefaultPeriodicity = 1;

		protected const WeekDays DefaultWeekDays = WeekDays.EveryDay;


		static CustomWeeklyRecurrenceControl()
		{
			RecurrenceInfoProperty = DependencyPropertyHelper.RegisterProperty<CustomWeeklyRecurrenceControl, RecurrenceInfo>("RecurrenceInfo", (RecurrenceInfo)null, delegate(CustomWeeklyRecurrenceControl d, DependencyPropertyChangedEventArgs<RecurrenceInfo> e)
			{
				d.OnRecurrenceInfoChanged(e.OldValue, e.NewValue);
			}, (CoercePropertyValueCallback<CustomWeeklyRecurrenceControl, RecurrenceInfo>)null);
		}

		/// <summary>
		/// Both properties are derived from the whole RecurrenceInfo, so replacing it must
		/// re-notify them even though their own setters never ran.
		/// </summary>
		private void OnRecurrenceInfoChanged(RecurrenceInfo oldRecInfo, RecurrenceInfo newRecInfo)
		{
			 RaiseOnPropertyChange("WeekDays");
			 RaiseOnPropertyChange("Periodicity");
		}

		public CustomWeeklyRecurrenceControl()
		{
			InitializeComponent();
		}

		public RecurrenceInfo RecurrenceInfo
		{
			get
			{
				return (RecurrenceInfo)GetValue(RecurrenceInfoProperty);
			}
			set
			{
				SetValue(RecurrenceInfoProperty, value);
			}
		}

		public int Periodicity
		{
			get
			{
				if (RecurrenceInfo == null)
				{
					return CustomWeeklyRecurrenceControl.DefaultPeriodicity;
				}
				return RecurrenceInfo.Periodicity;
			}
			set
			{
				// With no RecurrenceInfo the assignment is dropped and no notification is raised,
				// so the editor keeps showing the default of 1.
				if (RecurrenceInfo == null)
				{
					return;
				}
				RecurrenceInfo.Periodicity = value;
				 RaiseOnPropertyChange("Periodicity");
			}
		}

		public WeekDays WeekDays
		{
			get
			{
				if (RecurrenceInfo == null)
				{
					// EveryDay is shown until a RecurrenceInfo is bound.
					return CustomWeeklyRecurrenceControl.DefaultWeekDays;
				}
				return RecurrenceInfo.WeekDays;
			}
			set
			{
				if (RecurrenceInfo == null)
				{
					return;
				}
				RecurrenceInfo.WeekDays = value;
				 RaiseOnPropertyChange("WeekDays");
			}
		}

		protected override void ValidateValues(ValidationArgs args)
		{
			base.Validator.ValidateWeekCount(args, spinWeeklyWeeksCount, spinWeeklyWeeksCount.EditValue);
			base.Validator.ValidateDayOfWeek(args, weekDaysCheckEdit, WeekDays);
		}

		protected override void OnIsReadOnlyChanged(bool oldValue, bool newValue)
		{
			base.OnIsReadOnlyChanged(oldValue, newValue);
			// Hit-testing is switched off on the border rather than on the weekday editor, which
			// blocks clicks on everything inside the border.
			spinWeeklyWeeksCount.IsReadOnly = newValue;
			brdWeekDays.IsHitTestVisible = !newValue;
		}
    }
}
