/*
 * ICheckDigitAlgo wrapper that holds the two multipliers from the JSON and forwards each check to
 * CheckDigitAlgorithms.Mod10. The evens multiplier weights zero-based positions 0, 2, 4 and so on;
 * the odds multiplier weights positions 1, 3, 5.
 */
using PackageTrack.Interfaces;
using System.Collections.Generic;

namespace PackageTrack
{
    public class Mod10 : ICheckDigitAlgo
    {
        #region Fields
        private readonly int _evensMultiplier;
        private readonly int _oddsMultiplier;
        #endregion

        #region Constructors
        public Mod10(int evensMultiplier, int oddsMultiplier)
        {
            _evensMultiplier = evensMultiplier;
            _oddsMultiplier = oddsMultiplier;
        }
        #endregion

        #region Methods
        public bool Apply(List<int> list, int checkDigit)
        {
            return CheckDigitAlgorithms.Mod10(list, checkDigit, _evensMultiplier, _oddsMultiplier);
        }
        #endregion
    }
}
