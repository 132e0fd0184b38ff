using static PelvaNia.AT_AU.Util.ManagedProductInfo;
using PelvaNia.AT_AU.Util.UpdateInfo;
using System;
using System.Windows.Data;
using System.Windows.Markup;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// Maps a bound value to status information via StatusHelper, reading it either as an MnS state
    /// or as a numeric expiry status string.
    /// </summary>
    public class Converter_PopupStatus : MarkupExtension, IValueConverter
    {
        #region IValueConverter Members

        /// <summary>
        /// Get the status information based on input value
        /// </summary>
        public object Convert(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            int intStatus = 0;

            // Any non-null parameter switches to the MnS state path; its value is never read.
            if (parameter != null)
            {
                //this is the name of the image for MPI so based on MnS state get the image name
                intStatus = obtainExpiryStatusBaseOnMnSState(value);
            }
            else
            {
                //to get the name of the image based on expiry status use the function below
                string strExpiryStatus = string.Empty;
                // A null value is treated as empty before ToString is called.
                if (value != null && !string.IsNullOrEmpty(value.ToString()))
                {
                    strExpiryStatus = value.ToString();
                }
                else
                {
                    strExpiryStatus = "";
                }
                intStatus=obtainExpiryStatusBaseOnExpiryStatus(strExpiryStatus);
                
            }

            //now based on int value get the status information
            return StatusHelper.getStatus(intStatus);
        }
        //Get MnS state
        private int obtainExpiryStatusBaseOnMnSState(object value)
        {
            int intStatus;
            intStatus = 0;
            try
            {
                // A value that is not an MnSState fails the cast and falls back to 0.
                intStatus = (int)((MnSState)value);
            }
            catch { }

            return intStatus;
        }
        //get status value
        private int obtainExpiryStatusBaseOnExpiryStatus(string strExpiryStatus)
        {
            int intStatus;
            intStatus = 0;
            try
            {
                // Non-numeric or out-of-range text falls back to 0, e.g. "2" gives 2 but "abc"
                // gives 0.
                intStatus = System.Convert.ToInt32(strExpiryStatus);
            }
            catch { }

            return intStatus;
        }

        public object ConvertBack(object value, System.Type targetType, object parameter, System.Globalization.CultureInfo culture)
        {
            throw new NotSupportedException();
        }
        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            return this;
        }
        #endregion
    }
}
