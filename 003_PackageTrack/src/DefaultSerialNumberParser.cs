/*
 * Turns a serial-number string into the digit list a check-digit algorithm consumes, first
 * prepending the prefix when the optional regex finds a match anywhere in the input.
 */
using PackageTrack.Interfaces;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace PackageTrack
{
    public class DefaultSerialNumberParser : ISerialNumberParser
    {
        private readonly string _prefix;
        private readonly Regex _regex;


        public DefaultSerialNumberParser(Regex regex, string prefix)
        {
            _prefix = prefix;
            _regex = regex;
        }

        public DefaultSerialNumberParser() : this(null, string.Empty) { }

        public List<int> Apply(string serialNumberString)
        {
            string serialNumber = serialNumberString ?? string.Empty;
            var list = new List<int>();
            serialNumber = ((_regex != null) && _regex.IsMatch(serialNumber)) ? (_prefix + serialNumber) : serialNumber;
            foreach (var c in serialNumber)
            {
                // Digits map to their numeric value; any other character maps to its character
                // code minus 3, mod 10, so 'A' (code 65) becomes 62 % 10 = 2.
                list.Add(char.IsDigit(c) ? (int)char.GetNumericValue(c) : ((c - 3) % 10));
            }
            return list;
        }
    }
}
