/*
 * Check-digit algorithm that accepts every input, so the regex match alone decides.
 */
using PackageTrack.Interfaces;
using System.Collections.Generic;

namespace PackageTrack
{
    public class Dummy : ICheckDigitAlgo
    {
        #region Methods
        public bool Apply(List<int> list, int checkDigit)
        {
            return true;
        }
        #endregion
    }
}
