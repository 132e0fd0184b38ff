/*
 * Decides whether a digit list and a check digit agree.
 */
using System.Collections.Generic;

namespace PackageTrack.Interfaces
{
    public interface ICheckDigitAlgo
    {
        bool Apply(List<int> list, int checkDigit);
    }
}
