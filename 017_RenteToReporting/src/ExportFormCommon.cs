/*
 * Shared input helpers for export dialogs. Key filters limit text boxes to digits, or to digits
 * plus the culture's decimal separator. Parsers turn the text into a checked column width or page
 * number, showing an error box and returning false when the value is rejected.
 */
using System;
using System.Globalization;
using System.Windows.Forms;

namespace RenteTo.Reporting
{
    internal class ExportFormCommon
    {
        public static void EnforceInteger(TextBox textBox)
        {
            textBox.MaxLength = 10;
            textBox.KeyPress += textBox_IntegerKeyPress;
        }

        public static void EnforcePointSize(TextBox textBox)
        {
            textBox.MaxLength = 5;
            textBox.KeyPress += textBox_PointSizeKeyPress;
        }

        public static bool GetColumnWidth(TextBox textBox, out int twips)
        {
            try
            {
                // Points are multiplied by 20 and truncated to twips; for example, 36.0 gives 720
                // and 10.04 gives 200. The 200 to 5760 range equals the 10 to 288 points in the
                // message, and parse errors reach the same catch.
                twips = (int)(double.Parse(textBox.Text) * 20.0);
                if (twips < 200 || twips > 5760)
                {
                    throw new Exception();
                }
            }
            catch
            {
                MessageBox.Show("The column width provided by you is not valid. Please enter a positive number in the range 10 to 288 points.", "Error");
                twips = 0;
                return false;
            }
            return true;
        }

        public static bool GetPageNumber(TextBox textBox, out int pageNumber)
        {
            try
            {
                // Empty text and values above int.MaxValue throw here and are reported like values
                // below 1.
                pageNumber = int.Parse(textBox.Text);
                if (pageNumber < 1)
                {
                    throw new Exception();
                }
            }
            catch
            {
                MessageBox.Show("The page range value(s) are incorrect. Please enter a valid page range.", "Error");
                pageNumber = 0;
                return false;
            }
            return true;
        }

        private static void textBox_IntegerKeyPress(object sender, KeyPressEventArgs e)
        {
            // Backspace is let through so text can still be deleted; setting Handled drops every
            // other non-digit key.
            if (!char.IsDigit(e.KeyChar) && e.KeyChar != '\b')
            {
                e.Handled = true;
            }
        }

        private static void textBox_PointSizeKeyPress(object sender, KeyPressEventArgs e)
        {
            if (!char.IsDigit(e.KeyChar))
            {
                if (e.KeyChar != '\b')
                {
                    // This uses the current culture's separator, the same one double.Parse applies
                    // in GetColumnWidth.
                    if (!e.KeyChar.ToString().Equals(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))
                    {
                        e.Handled = true;
                    }
                }
            }
        }
    }
}
