/*
 * ICheckDigitAlgo wrapper that forwards each check to CheckDigitAlgorithms.Mod7, which takes no
 * parameters.
 */
using PackageTrack.Interfaces;
using System.Collections.Generic;

namespace PackageTrack
{
    public class Mod7 : ICheckDigitAlgo
    {
        #region Methods
        public bool Apply(List<int> list, int checkDigit)
        {
            return CheckDigitAlgorithms.Mod7(list, checkDigit);

        }
        #endregion
    }
}
