/*
 * Lets the user edit and save a recurring schedule and two session timeouts. The constructor reads
 * stored settings through SAU_Environment and fills the Check and Down minute and second boxes,
 * the time picker, and one of three DevExpress recurrence controls that share the single
 * RecurrenceInfo in rinfo. It clears refreshinprogress only after loading, so text-change
 * validation ignores the initial fill. Radio buttons switch which recurrence control is visible
 * and reset it to defaults. The timeout boxes take only digits and values below 60, and the save
 * button is disabled while either timeout is under five minutes. Saving writes the frequency first
 * and then the timeouts, each through its own SAU_Environment and StoreMe call, and reports the
 * outcome in a localized message box.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using DevExpress.Xpf.Core;
using PelvaNia.AT_AU.Util;
using DevExpress.XtraScheduler;
using PelvaNia.AT_AU.Console;
using PelvaNia.AT_AU.Util.Resources;
using System.Windows.Input;
using NLog;


namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// Interaction logic for Config_Update.xaml
    /// </summary>
    public partial class Config_Update
    {
        /// <summary>
        /// The daily, weekly and monthly controls all share this one object, so SaveFrequency reads
        /// the schedule from rinfo whichever control is visible.
        /// </summary>
        private readonly RecurrenceInfo rinfo;
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();
        /// <summary>
        /// True while the constructor fills the form; TimeOut_TextChanged returns early while it is
        /// set.
        /// </summary>
        private bool refreshinprogress;
        public Config_Update()
        {
            // Set before InitializeComponent and LoadSessionTimoutInfo so that text written into
            // the timeout boxes during loading does not toggle the save button.
            refreshinprogress = true;
            InitializeComponent();
            LoadSessionTimoutInfo();
            var env = new SAU_Environment(true);
            timePicker1.TimeInMin = env.schedule.timetoexecuteschedcheck;
            rinfo = new RecurrenceInfo();
            dailyRecurrenceControl1.RecurrenceInfo = rinfo;
            weeklyRecurrenceControl1.RecurrenceInfo = rinfo;
            monthlyRecurrenceControl1.RecurrenceInfo = rinfo;
            // The stored integer is cast to RecurrenceType. Only Daily, Weekly and Monthly restore
            // a control here; any other value makes none of the three visible in this constructor.
            rinfo.Type = (RecurrenceType)env.schedule.recurrencetype;
            if (rinfo.Type == RecurrenceType.Daily)
            {
                if (DailyFrequency != null)
                {
                    // The radio is checked before the stored values are applied. If
                    // RadioButton_Checked handles this event, it resets the control to defaults,
                    // and the assignments below then overwrite those defaults with the saved
                    // schedule.
                    DailyFrequency.IsChecked = true;
                }
                dailyRecurrenceControl1.WeekDays = (WeekDays)env.schedule.weekdays;
                dailyRecurrenceControl1.Periodicity = env.schedule.periodicity;
                dailyRecurrenceControl1.Visibility = Visibility.Visible;
            }
            else if (rinfo.Type == RecurrenceType.Weekly)
            {
                if (WeeklyFrequency != null)
                {
                    WeeklyFrequency.IsChecked = true;
                }
                weeklyRecurrenceControl1.WeekDays = (WeekDays)env.schedule.weekdays;
                weeklyRecurrenceControl1.Periodicity = env.schedule.periodicity;
                weeklyRecurrenceControl1.Visibility = Visibility.Visible;
            }
            else if (rinfo.Type == RecurrenceType.Monthly)
            {
                if (MonthlyFrequency != null)
                {
                    MonthlyFrequency.IsChecked = true;
                }
                monthlyRecurrenceControl1.WeekDays = (WeekDays)env.schedule.weekdays;
                monthlyRecurrenceControl1.Periodicity = env.schedule.periodicity;
                monthlyRecurrenceControl1.DayNumber = env.schedule.daynumber;
                monthlyRecurrenceControl1.MonthlyRecurrenceType = (WeekOfMonth)env.schedule.montlyrecurrencetype;
                monthlyRecurrenceControl1.WeekOfMonth = (WeekOfMonth)env.schedule.weekofmonth;
                monthlyRecurrenceControl1.Visibility = Visibility.Visible;
            }
            refreshinprogress = false;
        }

        /// <summary>
        /// Converts minute and second text to milliseconds, counting null or empty parts as 0.
        /// Example: "5" and "30" give (5*60+30)*1000 = 330000. Each part must parse as an Int32,
        /// which Timeout_PreviewTextInput enforces for typed characters.
        /// </summary>
        private static int CalcTimeoutAmount(string min, string sec)
        {
            int m;
            if (string.IsNullOrEmpty(min))
            {
                m = 0;
            }
            else
            {
                m = Convert.ToInt32(min);
            }
            int s;
            if (string.IsNullOrEmpty(sec))
            {
                s = 0;
            }
            else
            {
                s = Convert.ToInt32(sec);
            }
            return ((m*60)+s)*1000;
        }

        /// <summary>
        /// Returns true for an empty string, because the loop then has nothing to reject.
        /// </summary>
        private static bool AreAllValidNumericChars(string value)
        {
            foreach (char character in value)
            {
                if (Char.IsNumber(character) == false)
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Both the message and the caption are looked up through Localization, so callers pass a
        /// resource key rather than display text.
        /// </summary>
        private static MessageBoxResult MyMessageBox(string messageid, MessageBoxButton button = MessageBoxButton.OK,
            MessageBoxImage image = MessageBoxImage.Asterisk)
        {
            return DXMessageBox.Show(Localization.GetString(messageid), Localization.GetString("SageAdvisorUpdate"),
                                    button, image);
        }
        /// <summary>
        /// Splits each stored millisecond timeout into whole minutes and leftover seconds for the
        /// boxes, the reverse of CalcTimeoutAmount. Example: Check = 330000 gives 330 seconds,
        /// split into 5 and 30 and shown as "5" and "30".
        /// </summary>
        private void LoadSessionTimoutInfo()
        {
            var env = new SAU_Environment(true);
            int hour = 0;
            int min = env.timeout.Check/1000;
            // Only totals above 60 seconds are split; 60 or fewer stay entirely in the seconds
            // box, with 0 in the minutes box.
            if (min > 60)
            {
                hour = min/60;
                min = min - (hour*60);
            }
            CheckMinutes.Text = string.Format("{0}", hour);
            // The {0:00} format pads to two digits, so 5 shows as "05".
            CheckSeconds.Text = string.Format("{0:00}", min);
            int downhour = 0;
            int downmin = env.timeout.Download/1000;
            if (downmin > 60)
            {
                downhour = downmin/60;
                downmin = downmin - (downhour*60);
            }
            DownMinutes.Text = string.Format("{0}", downhour);
            DownSeconds.Text = string.Format("{0:00}", downmin);

        }

        /// <summary>
        /// Shared Checked handler for the frequency radios. It first hides all three controls, then
        /// shows the one for the checked radio and resets that control to default values.
        /// </summary>
        private void RadioButton_Checked(object sender, RoutedEventArgs e)
        {
            // The null checks let this run while InitializeComponent is still building the named
            // elements, since a radio checked in XAML can raise Checked before later elements
            // exist.
            if (dateEdit1 != null)
            {
                dateEdit1.IsEnabled = false;
            }
            if (weeklyRecurrenceControl1 != null)
            {
                weeklyRecurrenceControl1.Visibility = Visibility.Hidden;
            }
            if (monthlyRecurrenceControl1 != null)
            {
                monthlyRecurrenceControl1.Visibility = Visibility.Hidden;
            }
            if (dailyRecurrenceControl1 != null)
            {
                dailyRecurrenceControl1.Visibility = Visibility.Hidden;
            }
            
            if (CustomFrequency?.IsChecked == true)
            {
                // Custom only enables the date editor, starting at today; rinfo.Type is left
                // unchanged.
                dateEdit1.DateTime = DateTime.Today;
                dateEdit1.ShowToday = true;
                dateEdit1.IsEnabled = true;
            }
            if (WeeklyFrequency?.IsChecked == true && weeklyRecurrenceControl1 != null)
            {
                rinfo.Type = RecurrenceType.Weekly;
                weeklyRecurrenceControl1.WeekDays = WeekDays.Monday;
                weeklyRecurrenceControl1.Periodicity = 1;
                weeklyRecurrenceControl1.Visibility = Visibility.Visible;
            }
            if (MonthlyFrequency?.IsChecked == true && monthlyRecurrenceControl1 != null)
            {
                rinfo.Type = RecurrenceType.Monthly;
                monthlyRecurrenceControl1.WeekDays = WeekDays.Monday;
                monthlyRecurrenceControl1.Periodicity = 1;
                monthlyRecurrenceControl1.DayNumber = 1;
                monthlyRecurrenceControl1.MonthlyRecurrenceType = WeekOfMonth.None;
                monthlyRecurrenceControl1.WeekOfMonth = WeekOfMonth.None;
                monthlyRecurrenceControl1.Visibility = Visibility.Visible;
            }
            if (DailyFrequency?.IsChecked == true && weeklyRecurrenceControl1 != null)
            {
                rinfo.Type = RecurrenceType.Daily;
                dailyRecurrenceControl1.WeekDays = WeekDays.EveryDay;
                dailyRecurrenceControl1.Periodicity = 1;
                dailyRecurrenceControl1.Visibility = Visibility.Visible;
            }
        }
        private bool SaveFrequency()
        {
            var env = new SAU_Environment(true);
            env.schedule.recurrencetype = (int)rinfo.Type;
            env.schedule.weekdays = (int)rinfo.WeekDays;
            env.schedule.periodicity = rinfo.Periodicity;
            env.schedule.daynumber = rinfo.DayNumber;
            // The monthly recurrence type is read from the monthly control rather than from rinfo.
            env.schedule.montlyrecurrencetype = (int)monthlyRecurrenceControl1.MonthlyRecurrenceType;
            env.schedule.weekofmonth = (int)rinfo.WeekOfMonth;
            env.schedule.timetoexecuteschedcheck = timePicker1.TimeInMin;
            if (rinfo.Type == RecurrenceType.Daily)
            {
                // startday0 holds the anchor day as a whole OLE Automation date number; for daily
                // schedules that is today.
                env.schedule.startday0 = (int)DateTime.Today.ToOADate();
            }
            else if (rinfo.Type == RecurrenceType.Weekly)
            {
                // Subtracting DayOfWeek (Sunday = 0) moves back to the Sunday of the current week;
                // on a Wednesday (DayOfWeek 3) it goes back three days.
                env.schedule.startday0 = (int)DateTime.Today.ToOADate() - (int)DateTime.Today.DayOfWeek;
            }
            else if (rinfo.Type == RecurrenceType.Monthly)
            {
                // Subtracting Day and adding 1 gives the first of the month; on the 17th it goes
                // back 16 days.
                env.schedule.startday0 = (int)DateTime.Today.ToOADate() - (DateTime.Today.Day) + 1;
            }
            // ServiceManager.Reset runs only after a successful store, and it does not affect the
            // return value.
            if (env.StoreMe())
            {
                ServiceManager.Reset();
                return true;
            }
            return false;
        }

        /// <summary>
        /// Both timeouts are stored in milliseconds, converted from the minute and second boxes.
        /// </summary>
        private bool SaveTimeout()
        {
            var env = new SAU_Environment(true);
            env.timeout.Check = CalcTimeoutAmount(CheckMinutes.Text, CheckSeconds.Text);
            env.timeout.Download = CalcTimeoutAmount(DownMinutes.Text, DownSeconds.Text);
            return env.StoreMe();
        }
        /// <summary>
        /// If a timeout is less than 300000 ms (5 minutes) then disable the save button to prevent people from
        /// setting the check session less than 5 minutes
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void TimeOut_TextChanged(object sender, TextChangedEventArgs e)
        {
            //Don't fire any methods of this is a load event, this should only fire when the text changed happens
            //from a user manipulation.
            if (refreshinprogress)
            {
                return;
            }
            //Check to see if it the values should enable or disable the save button
            //Check Time
            if (CalcTimeoutAmount(CheckMinutes.Text, CheckSeconds.Text) < 300000)
            {
                // 300000 ms is five minutes, and each pair is tested on its own. Example: "4" and
                // "59" in the Check boxes give 299000, so save is disabled however long the Down
                // timeout is.
                SaveFrequencyTimeOut.IsEnabled = false;
            }
            // Other Time
            else if (CalcTimeoutAmount(DownMinutes.Text, DownSeconds.Text) < 300000)
            {
                SaveFrequencyTimeOut.IsEnabled = false;
            }
            else
            {
                SaveFrequencyTimeOut.IsEnabled = true;
            }
        }

        /// <summary>
        /// Blocks non-digit input and any keystroke that would make the box's value 60 or more;
        /// setting e.Handled to true drops the typed text.
        /// </summary>
        private void Timeout_PreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            TextBox timeOut = (TextBox) sender;
            if (AreAllValidNumericChars(e.Text))
            {
                if(timeOut.SelectionLength > 0)
                {
                    // With a selection, the typed text replaces it, so the range check is skipped.
                    e.Handled = false;
                }
                //Prevent entering a value that is greater than or equal to 60
                else if (timeOut.CaretIndex == 0)
                {
                    // At caret 0 the new digit goes in front: typing 7 before "5" gives 75, which
                    // is blocked.
                    e.Handled = Convert.ToUInt16(e.Text + timeOut.Text) >= 60;
                }
                else
                {
                    // At any other caret position the digit is treated as appended to the end,
                    // e.g. "5" plus 9 gives 59, which is allowed.
                    e.Handled = Convert.ToUInt16(timeOut.Text + e.Text) >= 60;
                }
            }
            else
            {
                e.Handled = true;
            }
            base.OnPreviewTextInput(e);
        }

        /// <summary>
        /// Save the session timout and call the save Frequency
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ButSave(object sender, RoutedEventArgs e)
        {
            // && short-circuits, so when SaveFrequency fails SaveTimeout is never called and the
            // failure message is shown.
            if (SaveFrequency() && SaveTimeout())
            {
                MyMessageBox("MsgSettingsSaved", MessageBoxButton.OK, MessageBoxImage.Asterisk);
            }
            else
            {
                MyMessageBox("MsgSettingsFailed", MessageBoxButton.OK, MessageBoxImage.Asterisk);
            }
        }
    }
}
