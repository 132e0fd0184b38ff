/*
 * ICheckDigitAlgo wrapper that forwards to CheckDigitAlgorithms.S10, whose weights are fixed and
 * need no parameters.
 */
using PackageTrack.Interfaces;
using System.Collections.Generic;

namespace PackageTrack
{
    public class S10 : ICheckDigitAlgo
    {
        #region Methods
        public bool Apply(List<int> list, int checkDigit)
        {
            return CheckDigitAlgorithms.S10(list, checkDigit);
        }
        #endregion
    }
}
