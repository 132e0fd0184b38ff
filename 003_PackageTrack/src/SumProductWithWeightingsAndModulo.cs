/*
 * ICheckDigitAlgo wrapper that keeps the weightings and the two moduli read from the JSON and
 * forwards them to CheckDigitAlgorithms.SumProductWithWeightingsAndModulo. The weightings array is
 * stored as given, so an empty array makes every non-empty serial fail.
 */
using PackageTrack.Interfaces;
using System.Collections.Generic;

namespace PackageTrack
{
    public class SumProductWithWeightingsAndModulo : ICheckDigitAlgo
    {
        #region Fields
        private readonly int[] _weightings;
        private readonly int _modulo1;
        private readonly int _modulo2;
        #endregion

        #region Constructors
        public SumProductWithWeightingsAndModulo(int[] weightings, int modulo1, int modulo2)
        {
            _weightings = weightings;
            _modulo1 = modulo1;
            _modulo2 = modulo2;
        }
        #endregion

        #region Methods
        public bool Apply(List<int> list, int checkDigit)
        {
            return CheckDigitAlgorithms.SumProductWithWeightingsAndModulo(list, checkDigit, _weightings, _modulo1, _modulo2);
        }
        #endregion
    }
}
