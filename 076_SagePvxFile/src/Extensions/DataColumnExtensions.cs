/*
 * Stores parsed field text in a column's DefaultValue and reads numeric precision and scale back
 * from its extended properties.
 */
using System;
using System.Data;

namespace Sage.Pvx.File.Extensions
{
    public static class DataColumnExtensions
    {
        /// <summary>
        /// Text is kept as a string, double or int according to the column type. Strings are cut to
        /// MaxLength, so "ABCDE" with MaxLength 3 becomes "ABC". Text that fails to parse becomes
        /// 0, so "12.5" in an int column stores 0. A null value clears the stored value.
        /// </summary>
        public static void SetValue(this DataColumn column, string value)
        {
            if (column == null)
            {
                throw new ArgumentNullException("column");
            }

            if (value == null)
            {
                column.DefaultValue = null;
                return;
            }

            if (column.DataType.Equals(typeof(string)))
            {
                column.DefaultValue = value.Length > column.MaxLength ? value.Substring(0, column.MaxLength) : value;
            }
            else if (column.DataType.Equals(typeof(double)))
            {
                double result;
                column.DefaultValue = double.TryParse(value, out result) ? result : 0;
            }
            else
            {
                int result;
                column.DefaultValue = int.TryParse(value, out result) ? result : 0;
            }
        }

        /// <summary>
        /// Null and DBNull clear the value; anything else goes through its ToString text.
        /// </summary>
        public static void SetValue(this DataColumn column, object value)
        {
            SetValue(column, value != null && !(value is DBNull) ? value.ToString() : null);
        }

        /// <summary>
        /// Returns 0 when no precision was recorded; a stored value must be a boxed int or the cast
        /// throws.
        /// </summary>
        public static int Precision(this DataColumn column)
        {
            if (column == null)
            {
                throw new ArgumentNullException("column");
            }

            if (column.ExtendedProperties.ContainsKey(Constants.ExtendedProperties.Precision) == false)
            {
                return 0;
            }

            return (int)column.ExtendedProperties[Constants.ExtendedProperties.Precision];
        }

        /// <summary>
        /// Follows the same rule as Precision, for the scale property.
        /// </summary>
        public static int Scale(this DataColumn column)
        {
            if (column == null)
            {
                throw new ArgumentNullException("column");
            }

            if (column.ExtendedProperties.ContainsKey(Constants.ExtendedProperties.Scale) == false)
            {
                return 0;
            }

            return (int)column.ExtendedProperties[Constants.ExtendedProperties.Scale];
        }
    }
}
