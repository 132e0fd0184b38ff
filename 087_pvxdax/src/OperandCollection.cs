/*
 * List holding one Operand built from each integer from 0 through DateOperands.Last120Days, in
 * that order; Item gives indexed access.
 */
using System.Collections.Generic;

namespace pvxdax
{
    public class OperandCollection : List<Operand>
    {
        #region Constructors

        public OperandCollection()
        {
            for (var i = 0; i <= Constants.DateOperands.Last120Days; i++)
                Add(new Operand(i));
        }

        #endregion Constructors

        public Operand Item(int index)
        {
            return this[index];
        }
    }
}
