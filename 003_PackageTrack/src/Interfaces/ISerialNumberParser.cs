/*
 * Converts a serial-number string into the digit list checked against a check digit.
 */
using System.Collections.Generic;

namespace PackageTrack.Interfaces
{
    public interface ISerialNumberParser
    {
        List<int> Apply(string serialNumberString);
    }
}
