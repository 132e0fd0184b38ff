using System;
using System.Windows.Data;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// A converter that takes in a collection of values
    /// from bindings in XAML, and produces a single output.
    /// This especially useful for showing/hiding UI in managed server edit dialog depending on MPI product Update link availability 
    /// </summary>
    public class Converter_MultiValueVisibility : IMultiValueConverter
    {
        /// <summary>
        /// Holds the inputs of the last Convert call so ConvertBack can hand them back unchanged.
        /// </summary>
        private object[] inpuValues;

        #region IMultiValueConverter Members

        /// <summary>
        /// This method converts value, return visible or collapsed
        /// </summary>
        object IMultiValueConverter.Convert(object[] values, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            inpuValues = values;
            string param = parameter.ToString();
            string updatelink = string.Empty;
            // Only the first bound value is read; a null first value counts as an empty link,
            // while a null parameter throws above.
            updatelink = values[0] == null ? string.Empty : values[0].ToString();
           
            

            //to indentify the type TextBlock or Hyperlink
            if (param.Contains("link."))
            {
                // Inside the link branch the BusinessCare hyperlink shows only when the update
                // link is empty, the inverse of the other links.
                if (param.Contains("HyperLinkBusinesCare"))
                {
                    //this is hyperlink type so based on product link return visibility
                    if (string.IsNullOrEmpty(updatelink.Trim()))
                    {
                        return System.Windows.Visibility.Visible;
                    }
                    else
                    {
                        return System.Windows.Visibility.Collapsed;
                    }

                }
                else
                { 
                    //this is hyperlink type so based on product link return visibility
                    if (string.IsNullOrEmpty(updatelink.Trim()))
                    {
                        // Other hyperlinks show only when there is an update link to follow.
                        return System.Windows.Visibility.Collapsed;
                    }
                    else
                    {
                        return System.Windows.Visibility.Visible;
                    }
                }
                  
            }
            else
            {
                //this is textblock type so based on product link return visibility
                if (string.IsNullOrEmpty(updatelink.Trim()))
                {
                    // A text block is the fallback message, so it shows only while the update link
                    // is empty or whitespace.
                    return System.Windows.Visibility.Visible;
                }
                else
                {
                    return System.Windows.Visibility.Collapsed;
                }
            }

         
        }

        object[] IMultiValueConverter.ConvertBack(object value, System.Type[] targetTypes, object parameter, System.Globalization.CultureInfo culture)
        {
            // Returns whatever Convert last saw, or null if Convert has not run yet.
            return inpuValues;
        }
        #endregion
    }
}
