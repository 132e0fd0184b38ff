/*
 * Turns one bound value into a Visibility: a non-null empty string or two MnSState values hide the
 * element, and any other value shows it. Because it derives from MarkupExtension and ProvideValue
 * returns this, XAML can use the converter inline without a resource entry.
 */
using static PelvaNia.AT_AU.Util.ManagedProductInfo;
using System;
using System.Windows;
using System.Windows.Data;
using System.Windows.Markup;


namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// A converter that takes in singlevalue
    /// to show/hide UI in managed server edit dialog
    /// </summary>
    public class Converter_SingleValueVisibility : MarkupExtension, IValueConverter
    {
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            // A null value fails both type tests and falls through to Visible, so only a non-null
            // empty string collapses.
            if (value is String)
            {
                try
                {
                    if (string.IsNullOrEmpty((String)value))
                    {
                        return Visibility.Collapsed;
                    }
                }
                catch { }
            }
            else if (value is MnSState)
            {
                
                // Missing and Abort collapse; every other MnSState stays visible.
                if (((MnSState)(value)) == MnSState.Missing
                  || ((MnSState)(value)) == MnSState.Abort)
                {
                    return Visibility.Collapsed;
                }
            }
          

            return Visibility.Visible;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            return null;
        }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return this;
        }
    }
}
