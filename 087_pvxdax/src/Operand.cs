/*
 * Wraps one date operand number, passed through DateOperands.RangeCheck. Whether it is a range,
 * and which ends it bounds, follows from where its value falls in the DateOperands ordering;
 * Description looks up its text in DateOperands.Values.
 */
using pvxdax.Constants;

namespace pvxdax
{
    public class Operand
    {
        public Operand(int value)
        {
            Value = DateOperands.RangeCheck(value);
        }

        public override string ToString()
        {
            return Description;
        }

        #region Propertues

        public int Value { get; }
        public string Description => DateOperands.Values[Value];
        
        public bool HasRangeEnd => Value is >= DateOperands.LastWeek and <= DateOperands.NextYear or >= DateOperands.Last7Days and <= DateOperands.Last120Days;

        public bool HasRangeStart => Value is >= DateOperands.LastWeek and <= DateOperands.Next120Days;

        public bool IsRange => Value is >= DateOperands.LastWeek and <= DateOperands.Last120Days;

        #endregion
    }
}
