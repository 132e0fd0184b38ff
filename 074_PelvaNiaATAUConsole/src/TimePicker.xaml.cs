/*
 * Provides hour and minute entry through two text boxes, HourBox and MinuteBox, that hold
 * two-digit text. Values are read back by parsing that text, with the hour falling back to 1 and
 * the minute to 0 when validation fails. TimeInMin combines them as hour*60 plus minute, and
 * Config_Update stores that as the schedule check time. Up and down buttons and arrow keys step
 * each value and wrap at the ends. TextChanged and LostKeyboardFocus handlers reset text that is
 * empty, too long or invalid.
 */
using System;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// Interaction logic for TimePicker.xaml
    /// </summary>
    public partial class TimePicker
    {
        public TimePicker()
        {
            InitializeComponent();

            HourBox.Text = "00";
            MinuteBox.Text = "00";
        }

        /// <summary>
        /// The getter parses HourBox and returns 1 when the text fails IsValidHour, for example
        /// when it is empty. The setter pads to two digits but does not clamp, so 25 would show as
        /// "25".
        /// </summary>
        public int Hour24
        {
            get
            {
                int hour = 1;
                if (IsValidHour(HourBox.Text))
                {
                    hour = Convert.ToInt32(HourBox.Text);
                }
                return hour;
            }
            set
            {
                int hour = value;
                if (hour < 10)
                {
                    HourBox.Text = "0" + hour.ToString();
                }
                else
                {
                    HourBox.Text = hour.ToString();
                }
            }
        }
        /// <summary>
        /// The setter clamps to 0..59 before padding, so 75 becomes "59" and -3 becomes "00".
        /// </summary>
        public int Minute
        {
            get
            {
                int minute = 0;
                if (IsValidMinute(MinuteBox.Text))
                {
                    minute = Convert.ToInt32(MinuteBox.Text);
                }
                return minute;
            }
            set
            {
                int minute = value > 59 ? 59 : value;
                minute = minute < 0 ? 0 : minute;
                if (minute < 10)
                {
                    MinuteBox.Text = "0" + minute.ToString();
                }
                else
                {
                    MinuteBox.Text = minute.ToString();
                }
            }
        }

        /// <summary>
        /// Uses the same fallbacks as Hour24 and Minute. The setter splits the value back into
        /// parts: 90 gives hour 1 and minute 30, shown as "01" and "30".
        /// </summary>
        public int TimeInMin
        {
            get
            {
                int hour = 1;
                if (IsValidHour(HourBox.Text))
                {
                    hour = Convert.ToInt32(HourBox.Text);
                }
                int minute = 0;
                if (IsValidMinute(MinuteBox.Text))
                {
                    minute = Convert.ToInt32(MinuteBox.Text);
                }
                return (hour * 60)+minute;
            }
            set
            {
                int min = value / 60;
                int seconds = value - (min * 60);
                Hour24 = min;
                Minute = seconds;
            }
        }
        /// <summary>
        /// The pattern is anchored at both ends and needs one or more ASCII digits, so empty text,
        /// a sign or a space fails; both validators call this first.
        /// </summary>
        private static bool IsNumber(string text)
        {
            var regex = new Regex("^[0-9]+$");
            return regex.IsMatch(text);
        }
        private static bool IsValidMinute(string text)
        {
            if (IsNumber(text) == false)
            {
                return false;
            }
            var regex = new Regex(@"(0?|[1-5]\d){1,2}");
            return regex.IsMatch(text);
        }
        private static bool IsValidHour(string text)
        {
            if (IsNumber(text) == false)
            {
                return false;
            }
            var regex = new Regex("0?[0-9]|1[0-9]|2[0-3]");
            return regex.IsMatch(text);
        }

        /// <summary>
        /// Invalid text counts as 1, so the first step shows "02". 23 wraps to "00", and results
        /// below 10 get a leading zero.
        /// </summary>
        private void HourUp()
        {
            int hour;
            if (IsValidHour(HourBox.Text))
            {
                hour = Convert.ToInt32(HourBox.Text);
            }
            else
            {
                hour = 1;
            }
            if (hour < 23)
            {
                hour++;
                if (hour < 10)
                {
                    HourBox.Text = "0" + hour.ToString();
                }
                else
                {
                    HourBox.Text = hour.ToString();
                }
            }
            else
            {
                HourBox.Text = "00";
            }
        }
        /// <summary>
        /// Only hours above 1 step down. Both "01" and "00" wrap to "23", and invalid text counts
        /// as 0, so it also wraps to "23".
        /// </summary>
        private void HourDown()
        {
            int hour;
            if (IsValidHour(HourBox.Text))
            {
                hour = Convert.ToInt32(HourBox.Text);
            }
            else
            {
                hour = 0;
            }
            if (hour > 1)
            {
                hour--;
                if (hour < 10)
                {
                    HourBox.Text = "0" + hour.ToString();
                }
                else
                {
                    HourBox.Text = hour.ToString();
                }
            }
            else
            {
                HourBox.Text = "23";
            }
        }
        private void UpHour_Click(object sender, RoutedEventArgs e)
        {
            HourUp();
        }
        private void DownHour_Click(object sender, RoutedEventArgs e)
        {
            HourDown();
        }
        /// <summary>
        /// 59 wraps to "00". Invalid text counts as 0, so the first step shows "01".
        /// </summary>
        private void MinuteUp()
        {
            int minute;
            if (IsValidMinute(MinuteBox.Text))
            {
                minute = Convert.ToInt32(MinuteBox.Text);
            }
            else
            {
                minute = 0;
            }
            if (minute < 59)
            {
                minute++;
                if (minute < 10)
                {
                    MinuteBox.Text = "0" + minute.ToString();
                }
                else
                {
                    MinuteBox.Text = minute.ToString();
                }
            }
            else
            {
                MinuteBox.Text = "00";
            }
        }

        /// <summary>
        /// 0 wraps to "59", and invalid text counts as 0, so it wraps too.
        /// </summary>
        private void MinuteDown()
        {
            int minute;
            if (IsValidMinute(MinuteBox.Text))
            {
                minute = Convert.ToInt32(MinuteBox.Text);
            }
            else
            {
                minute = 0;
            }
            if (minute > 0)
            {
                minute--;
                if (minute < 10)
                {
                    MinuteBox.Text = "0" + minute.ToString();
                }
                else
                {
                    MinuteBox.Text = minute.ToString();
                }
            }
            else
            {
                MinuteBox.Text = "59";
            }
        }
        private void UpMinute_Click(object sender, RoutedEventArgs e)
        {
            MinuteUp();
        }
        private void DownMinute_Click(object sender, RoutedEventArgs e)
        {
            MinuteDown();
        }
        /// <summary>
        /// An empty box without focus is refilled with "00"; the return matters because setting
        /// Text raises TextChanged again. While focused, a single character is left alone so the
        /// user can finish typing, and text longer than two characters resets to "00".
        /// </summary>
        private void HourBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (string.IsNullOrEmpty(HourBox.Text) && !HourBox.IsFocused)
            {
                HourBox.Text = "00";
                return;
            }

            if (!string.IsNullOrEmpty(HourBox.Text) && HourBox.IsFocused)
            {
                if (HourBox.Text.Length > 1 && HourBox.Text.Length < 3 &&
                    TimePicker.IsValidHour(HourBox.Text))
                {
                    int hour = Convert.ToInt32(HourBox.Text);
                    // An hour above 23 resets to "00" rather than clamping; the hour < 0 branch
                    // cannot be reached because IsNumber rejects a minus sign.
                    if (hour > 23)
                    {
                        HourBox.Text = "00";
                    }
                    else if (hour < 0)
                    {
                        HourBox.Text = "00";
                    }
                }
                else if (HourBox.Text.Length > 2 || (!IsValidHour(HourBox.Text) && HourBox.Text.Length > 1))
                {
                    HourBox.Text = "00";
                }
            }
        }

        /// <summary>
        /// Follows the same rules as HourBox_TextChanged, except that a two-digit minute above 59
        /// is clamped to "59" instead of reset, so "75" becomes "59".
        /// </summary>
        private void MinuteBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (string.IsNullOrEmpty(MinuteBox.Text) && !MinuteBox.IsFocused)
            {
                MinuteBox.Text = "00";
                return;
            }

            if (!string.IsNullOrEmpty(MinuteBox.Text) && MinuteBox.IsFocused)
            {
                if (MinuteBox.Text.Length > 1 && MinuteBox.Text.Length < 3 &&
                    TimePicker.IsValidMinute(MinuteBox.Text))
                {
                    int minute = Convert.ToInt32(MinuteBox.Text);
                    if (minute > 59)
                    {
                        MinuteBox.Text = "59";
                    }
                    else if (minute < 0)
                    {
                        MinuteBox.Text = "00";
                    }
                }
                else if (MinuteBox.Text.Length > 2 || (!IsValidMinute(MinuteBox.Text) && MinuteBox.Text.Length > 1))
                {
                    MinuteBox.Text = "00";
                }
            }
        }

        /// <summary>
        /// Arrow keys step the hour only while the box has focus; e.Handled is not set, so the key
        /// still reaches the TextBox.
        /// </summary>
        private void HourBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Up || e.Key == Key.Down)
            {
                if (HourBox.IsFocused)
                {
                    if (e.Key == Key.Up)
                    {
                        HourUp();
                    }
                    else
                    {
                        HourDown();
                    }
                }
            }
        }

        private void MinuteBox_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Up || e.Key == Key.Down)
            {
                if (MinuteBox.IsFocused)
                {
                    if (e.Key == Key.Up)
                    {
                        MinuteUp();
                    }
                    else
                    {
                        MinuteDown();
                    }
                }
            }
        }
        /// <summary>
        /// Unlike the empty, unfocused case in HourBox_TextChanged, which writes "00", this handler
        /// writes "01".
        /// </summary>
        private void HourBox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            //Set box txt property to 01 if there is no valid text and it lost focus
            if ((string.IsNullOrEmpty(HourBox.Text)) ||
                (!IsValidHour(HourBox.Text)))
            {
                HourBox.Text = "01";
            }

        }

        /// <summary>
        /// Empty or invalid minute text becomes "00" when focus leaves, matching the minute
        /// getter's fallback.
        /// </summary>
        private void MinuteBox_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            if ((string.IsNullOrEmpty(MinuteBox.Text)) ||
                (!IsValidMinute(MinuteBox.Text)))
            {
                MinuteBox.Text = "00";
            }
        }
    }
}
