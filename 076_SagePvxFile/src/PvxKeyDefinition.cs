/*
 * Describes one index of a file as the ordered list of DataColumns its segments map to, and builds
 * or reads key strings for it. The constructor maps each segment's field number onto the table's
 * columns; Size sums the segment widths, GetKeyFromValues composes a padded key from values, and
 * Value reads the key of the current record live from the file.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using Sage.Pvx.File.Extensions;
using Sage.Pvx.File.Interfaces;
using Sage.Pvx.File.Native;

namespace Sage.Pvx.File
{
    public class PvxKeyDefinition : IPvxKeyDefinition
    {
        private const string ExternalName = "External";
        private IPvxBaseFile _file;

        private string GetKeyValue()
        {
            return !_file.GetKey(out var key, Ordinal) ? null : key;
        }

        public IList<DataColumn> Columns { get; } = new List<DataColumn>();

        internal PvxKeyDefinition(IPvxBaseFile file,
            DataColumnCollection columns, int ordinal, PvxIndexInfo index)
        {
            _file = file ?? throw new ArgumentNullException("file");
            if (columns == null)
            {
                throw new ArgumentNullException("columns");
            }
            if (index == null)
            {
                throw new ArgumentNullException("index");
            }
            Ordinal = ordinal;
            Name = index.Name;
            foreach (var seg in index.Segments)
            {
                // Field number 255 marks a segment with no table field when the table has fewer
                // than 256 columns; it gets its own string column named External, sized to the
                // segment and not added to the table's columns.
                if (seg.FieldNumber == 255 && columns.Count < 256)
                {
                    var external = new DataColumn(ExternalName, typeof (string))
                    {
                        MaxLength = (int) seg.Size
                    };
                    Columns.Add(external);
                }
                else
                {
                    Columns.Add(columns[seg.FieldNumber]);
                }
            }
        }

        /// <summary>
        /// Every value but the last is padded with '\0' up to its column's MaxLength, so a partial
        /// key can be built: with lengths 4 and 6, {"AB", "X"} yields "AB\0\0X". Null values count
        /// as empty, and values longer than MaxLength are not cut.
        /// </summary>
        public string GetKeyFromValues(object[] values)
        {
            if (values == null || values.Length == 0)
            {
                throw new ArgumentNullException("values");
            }
            if (values.Length > Columns.Count)
            {
                throw new ArgumentOutOfRangeException("values");
            }
            var key = new StringBuilder();
            var valueIndex = values.Length - 1;
            for (var i = 0; i < values.Length; i++)
            {
                var value = values[i]?.ToString() ?? string.Empty;
                key.Append(value);
                if (i == valueIndex)
                {
                    break;
                }
                if (value.Length < Columns[i].MaxLength)
                {
                    key.Append('\0', Columns[i].MaxLength - value.Length);
                }
            }
            return key.ToString();
        }

        public string Name { get; private set; }

        public int Ordinal { get; }

        public int Count
        {
            get
            {
                return Columns.Count;
            }
        }

        /// <summary>
        /// String columns add their MaxLength and other types their Precision(); PvxTable uses this
        /// as the length of its end-of-file seek key.
        /// </summary>
        public int Size
        {
            get
            {
                return Columns.Sum(c =>
                    c.DataType.Equals(typeof(string)) ? c.MaxLength : c.Precision());
            }
        }

        /// <summary>
        /// Read from the file at its current position on each access; null when GetKey fails.
        /// </summary>
        public string Value
        {
            get
            {
                return GetKeyValue();
            }
        }
    }
}
