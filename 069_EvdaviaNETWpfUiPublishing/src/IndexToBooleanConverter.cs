/*
 * Three one-way WPF converters: two multi-value converters turn a pair of booleans into a
 * background colour or a visibility, and one turns a selection index into an enabled flag.
 */
using System;
using System.Globalization;
using System.Windows;
using System.Windows.Data;

using controls = System.Windows.Controls;

namespace Evdavia.NET.WpfUi.Publishing
{
    public class TextInputToBackgroundConverter : IMultiValueConverter
    {
        public object Convert(object[] values,
        Type targetType,
        object parameter,
        CultureInfo culture)
        {
            // Both inputs must be boolean; any other pair, such as an unset binding value, falls
            // through to Transparent.
            if ((values[0] is bool) && (values[1] is bool))
            {
                bool hasText = !(bool)values[0];
                // White when the second flag is true or the first is false; only first true with
                // second false gives Transparent.
                if ((bool)values[1] || hasText)
                    return System.Windows.Media.Colors.White;
            }

            return System.Windows.Media.Colors.Transparent;
        }

        /// <summary>
        /// Throws on every call, so bindings using this converter must be one-way.
        /// </summary>
        public object[] ConvertBack(object value,
        Type[] targetTypes, object parameter,
        System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    public class TextInputToVisibilityConverter : IMultiValueConverter
    {
        public object Convert(object[] values,
        Type targetType,
        object parameter,
        CultureInfo culture)
        {
            // Same test as the background converter, with Collapsed in place of White, so the two
            // stay in step when bound to the same pair.
            if ((values[0] is bool) && (values[1] is bool))
            {
                bool hasText = !(bool)values[0];
                if ((bool)values[1] || hasText)
                    return Visibility.Collapsed;
            }

            return Visibility.Visible;
        }

        public object[] ConvertBack(object value,
        Type[] targetTypes, object parameter,
        System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }

    public class IndexToBooleanConverter : IValueConverter
    {
        public object Convert(object value,
            Type targetType,
            object parameter,
            System.Globalization.CultureInfo culture)
        {
            bool isEnabled = false;

            if (value is int)
            {
                // Only exactly -1 counts as no selection: -1 gives false, while 0 or 5 give true,
                // and a non-int value keeps the initial false.
                if ((int)value == -1)
                {
                    isEnabled = false;
                }
                else
                {
                    isEnabled = true;
                }

            }

            return isEnabled;
        }

        public object ConvertBack(object value,
        Type targetType, object parameter,
        System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
