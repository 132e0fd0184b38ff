/*
 * Holds one class record split into fields, in this order: key, description, type and length. A
 * record with fewer than four fields leaves every property unset.
 */
using System;

namespace pvxdax
{
    public class PvxClassItem
    {
        #region Constructors

        public PvxClassItem(string[] fields)
        {
            LoadFields(fields);
        }

        #endregion

        #region Properties

        public string ItemKey { get; private set; }
        public string ItemType { get; private set; }
        public string Description { get; private set; }
        public int Length { get; private set; } = 0;

        #endregion

        #region Methods

        private void LoadFields(string[] fields)
        {
            if (fields == null || fields.Length < 4)
                return;

            if (!string.IsNullOrEmpty(fields[0]))
                ItemKey = fields[0];

            if (!string.IsNullOrEmpty(fields[1]))
                Description = fields[1];

            if (!string.IsNullOrEmpty(fields[2]))
                ItemType = fields[2];

            if (!string.IsNullOrEmpty(fields[3]))
                Length = (int)Math.Truncate(Convert.ToDouble(fields[3]));
        }

        #endregion
    }
}
