/*
 * Reads table metadata from a file's dictionary and index descriptions. TableName takes dictionary
 * entry 0. Columns walks entries from 1 on, splitting each column record into length-prefixed
 * fields and turning them into DataColumns whose type, length, precision and scale come from those
 * fields. The key helpers summarize the file's Indexes list.
 */
using Sage.Pvx.File.Native;
using System;
using System.Collections.Generic;
using System.Data;
using System.Text;

namespace Sage.Pvx.File.Extensions
{
    public static class PvxBaseFileExtensions
    {
        #region Private Methods

        /// <summary>
        /// Type code of a string column; any other code is read as numeric.
        /// </summary>
        private const string StringType = "S";

        /// <summary>
        /// Decodes bytes from offset up to the first zero byte or the end of the buffer, using the
        /// system default code page; no bytes give an empty string.
        /// </summary>
        private static string ReadString(byte[] buffer, int offset)
        {
            int length = 0;
            while (offset + length < buffer.Length && buffer[offset + length] > 0)
            {
                length++;
            }

            if (length > 0)
            {
                return Encoding.Default.GetString(buffer, offset, length);
            }

            return string.Empty;
        }

        /// <summary>
        /// Splits a column definition record into 20 fields. Each field is preceded by its length:
        /// one byte when the top bit is clear, otherwise two bytes forming a 15-bit length, so 0x81
        /// 0x02 gives 258. The byte after each field is the next field's length. It is saved in
        /// byte0 before being replaced with 0 to terminate the current field, so the caller's
        /// buffer is changed.
        /// </summary>
        private static string[] ReadFields(byte[] buffer)
        {
            var result = new string[20]; // <-- Column definition record can have 20 segments.
            byte byte0 = buffer[0];

            for (int i = 0, offset = 0; i <= 19; i++)
            {
                bool singleByteSize = false;
                if ((byte0 & 0x80) == 0)
                {
                    singleByteSize = true;
                }

                if (!singleByteSize && offset + 1 >= buffer.Length)
                {
                    throw new PvxFileException("Column definition record is invalid.");
                }

                int size = (singleByteSize ? byte0 : ((byte0 & 0x7f) << 8 | buffer[offset + 1] & 0xff));

                offset += singleByteSize ? 1 : 2;

                var index = offset;

                // The buffer must also hold the following length byte, so a field that ends
                // exactly at the buffer's end is rejected.
                if (offset + size >= buffer.Length)
                {
                    throw new PvxFileException("Column definition record is invalid.");
                }

                offset += size;
                byte0 = buffer[offset];
                buffer[offset] = 0;
                result[i] = ReadString(buffer, index);
            }

            return result;
        }

        /// <summary>
        /// Field 1 is the name, 2 the caption, 3 the type code and 4 the length; fields 11 and 19
        /// are kept as extended properties when present. A numeric length "10.2" gives a double
        /// with precision 10 and scale 2, and "5" gives an int with precision 5 and scale 0. A
        /// string column uses the length as its MaxLength.
        /// </summary>
        private static DataColumn ReadColumnDefinition(byte[] buffer)
        {
            var result = new DataColumn();
            var columnInfo = ReadFields(buffer);
            result.ColumnName = columnInfo[1];
            result.Caption = columnInfo[2];
            result.DataType = string.Equals(columnInfo[3], StringType) ? typeof(string) : typeof(double);

            // Extended properties.
            if (string.IsNullOrEmpty(columnInfo[11]) == false)
            {
                result.ExtendedProperties.Add(Constants.ExtendedProperties.KeyDefinition, columnInfo[11]);
            }

            if (string.IsNullOrEmpty(columnInfo[19]) == false)
            {
                result.ExtendedProperties.Add(Constants.ExtendedProperties.Extension, columnInfo[19]);
            }

            var columnLength = columnInfo[4];
            if (result.DataType.Equals(typeof(double)))
            {
                var defn = columnLength.Split('.');
                if (defn.Length == 2)
                {
                    result.ExtendedProperties.Add(Constants.ExtendedProperties.Precision, Convert.ToInt32(defn[0]));
                    result.ExtendedProperties.Add(Constants.ExtendedProperties.Scale, Convert.ToInt32(defn[1]));
                }
                else
                {
                    result.DataType = typeof(int);
                    result.ExtendedProperties.Add(Constants.ExtendedProperties.Precision, Convert.ToInt32(columnLength));
                    result.ExtendedProperties.Add(Constants.ExtendedProperties.Scale, 0);
                }
            }
            else
            {
                result.MaxLength = Convert.ToInt32(columnLength);
            }

            return result;
        }

        #endregion Private Methods

        #region Public Methods

        /// <summary>
        /// Entry 0 holds the name as a length-prefixed string; a length byte of 5 puts the
        /// terminator at index 6, and bytes 1 to 5 are read. Returns empty when the read yields
        /// nothing.
        /// </summary>
        public static string TableName(this Interfaces.IPvxBaseFile file)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }

            var buffer = new byte[1024];
            if (NativeMethods.ReadDictionary(file.Handle, 0, buffer, buffer.Length) <= 0)
            {
                return string.Empty;
            }

            // Null string.
            buffer[buffer[0] + 1] = 0;
            return ReadString(buffer, 1);
        }

        /// <summary>
        /// Adds one column per dictionary entry from 1 on and stops at the first entry that is
        /// absent or lacks the expected leading bytes; the returned collection belongs to a new
        /// DataTable.
        /// </summary>
        public static DataColumnCollection Columns(this Interfaces.IPvxBaseFile file)
        {
            if (file == null)
            {
                throw new ArgumentNullException("file");
            }

            var table = new DataTable();
            var buffer = new byte[1024];

            var index = 1;
            while (NativeMethods.ReadDictionary(file.Handle, index++, buffer, buffer.Length) > 0)
            {
                if ((buffer[0] < 3) || (buffer[1] != 0) || (buffer[2] != 0) || (buffer[3] != 0xb9))
                {
                    break;
                }

                table.Columns.Add(ReadColumnDefinition(buffer));
            }
            return table.Columns;
        }

        public static int KeyCount(this Interfaces.IPvxBaseFile file)
        {
            if (file == null)
            {
                return 0;
            }

            return file.Indexes.Count;
        }

        public static IList<int> KeySizes(this Interfaces.IPvxBaseFile file)
        {
            var result = new List<int>();
            foreach (PvxIndexInfo indexInfo in file.Indexes)
            {
                result.Add(indexInfo.KeySize);
            }

            return result;
        }

        /// <summary>
        /// Lists the field number of each segment of the given index, or an empty list when the
        /// file or the index is null.
        /// </summary>
        public static IList<int> KeyColumns(this Interfaces.IPvxBaseFile file, int key)
        {
            var index = file == null ? null : file.Indexes[key];

            var result = new List<int>();
            if (index == null)
            {
                return result;
            }

            foreach (var segment in index.Segments)
            {
                result.Add(segment.FieldNumber);
            }

            return result;
        }

        #endregion Public Methods
    }
}
