/*
 * Builds carrier definitions from every JSON resource embedded in this assembly and tests tracking
 * numbers against them. GetCarriers deserializes each resource into a CarrierJsonClass and
 * flattens its tracking_numbers entries. It turns each entry's regex fragments, checksum and
 * serial-number format into a Regex, an ICheckDigitAlgo and an ISerialNumberParser. Matches then
 * chains those three: the regex must match and yield the SerialNumber and CheckDigit groups, the
 * parser turns the serial group into a digit list, and the algorithm compares that list with the
 * check digit. Any failure inside that chain is reported as no match.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using PackageTrack.Interfaces;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;

namespace PackageTrack
{
    /// <summary>
    /// Represents a carrier as entered in the carrier database.
    /// </summary>
    public class CarrierBase : ICarrierBase
    {
        #region Properties
        /// <summary>
        /// Gets the name of the carrier.
        /// </summary>
        public string Name { get; internal set; }

        /// <summary>
        /// Name of the carrier object whose tracking_numbers list held this definition, so several
        /// definitions can share it.
        /// </summary>
        public string ParentName { get; internal set; }

        public TestNumbersJsonClass TestNumbers { get; set; }

        /// <summary>
        /// Gets the url to track package with 
        /// </summary>
        public string TrackingUrl { get; internal set; }
        #endregion

        #region Fields
        /// <summary>
        /// Set by the constructor, none of them null, and used by Matches in the order regex,
        /// serial parser, check-digit algorithm.
        /// </summary>
        internal ISerialNumberParser _serialNumberParser;
        internal ICheckDigitAlgo _checkDigitAlgo;
        internal Regex _regex;

        #endregion

        #region Constants
        /// <summary>
        /// Named groups the carrier regex has to define for Matches to succeed.
        /// </summary>
        private const string SerialNumber = "SerialNumber";
        private const string CheckDigit = "CheckDigit";
        private const string Space = " ";
        #endregion

        #region Private Static Methods
        /// <summary>
        /// Removes only the ' ' character; tabs and other whitespace stay.
        /// </summary>
        public static string StripSpace(string value)
        {
            return value.Replace(Space, string.Empty);
        }
        /// <summary>
        /// Reads every manifest resource in this assembly as carrier JSON, so each resource has to
        /// deserialize to a CarrierJsonClass with a tracking_numbers list or GetCarriers fails.
        /// </summary>
        private static List<CarrierDataJsonClass> GetCarrierDataJson()
        {
            var assembly = typeof(CarrierBase).Assembly;
            var resources = assembly.GetManifestResourceNames();
            var dataToReturn = new List<CarrierDataJsonClass>();
            foreach (var resource in resources)
            {
                using (Stream stream = assembly.GetManifestResourceStream(resource))
                using (StreamReader streamReader = new StreamReader(stream))
                using (JsonTextReader reader = new JsonTextReader(streamReader) { CloseInput = false })
                {
                    var carrierData = new JsonSerializer().Deserialize<CarrierJsonClass>(reader);
                    foreach (var data in carrierData.TrackingNumbers)
                    {
                        data.ParentName = carrierData.Name;
                        dataToReturn.Add(data);
                    }
                }
            }

            return dataToReturn;
        }
        /// <summary>
        /// Picks the algorithm by case-insensitive name and passes on only the parameters that
        /// algorithm takes; an unknown name throws ApplicationException, which aborts GetCarriers.
        /// </summary>
        private static ICheckDigitAlgo ParseCheckDigitAlgo(CheckumJsonClass checksum)
        {
            if (checksum == null) { throw new ArgumentNullException(nameof(checksum)); }
            if (checksum.Name.Equals("mod10", StringComparison.OrdinalIgnoreCase))
            {
                return new Mod10(checksum.EvensMultiplier, checksum.OddsMultiplier);
            }
            if (checksum.Name.Equals("mod7", StringComparison.OrdinalIgnoreCase))
            {
                return new Mod7();
            }
            if (checksum.Name.Equals("s10", StringComparison.OrdinalIgnoreCase))
            {
                return new S10();
            }
            if (checksum.Name.Equals("sum_product_with_weightings_and_modulo", StringComparison.OrdinalIgnoreCase))
            {
                // Without weightings the array is empty, so any non-empty serial number fails the
                // length check.
                return new SumProductWithWeightingsAndModulo(checksum.Weightings?.ToArray() ?? new int[] { }, checksum.Modulo1, checksum.Modulo2);
            }
            if (checksum.Name.Equals("dummy", StringComparison.OrdinalIgnoreCase))
            {
                return new Dummy();
            }
            throw new ApplicationException($"Unrecognized check_digit_algorithm: {checksum.Name}");
        }
        /// <summary>
        /// With no format or no prepend rule, the parser adds no prefix and only converts
        /// characters to digits.
        /// </summary>
        private static ISerialNumberParser ParseSerialNumberFormat(SerialNumberFormatJsonClass serialNumberFormat)
        {
            if (serialNumberFormat == null || serialNumberFormat.PrependIf == null)
            {
                return new DefaultSerialNumberParser();
            }
            return new DefaultSerialNumberParser(
                new Regex(serialNumberFormat.PrependIf.MatchesRegex),
                serialNumberFormat.PrependIf.Content);
        }
        /// <summary>
        /// The JSON splits one pattern across several strings; they are joined with no separator
        /// into a single Regex.
        /// </summary>
        private static Regex ParseRegex(List<string> regex)
        {
            StringBuilder stringBuilder = new StringBuilder();
            foreach (var str in regex)
            {
                stringBuilder.Append(str);
            }
            return new Regex(stringBuilder.ToString());
        }
        #endregion

        #region Constructor (s)

        /// <summary>
        /// Empty strings count as missing here and throw ArgumentNullException just as null does.
        /// </summary>
        public CarrierBase(string name, string parentName, string trackingUrl, Regex regex, ICheckDigitAlgo checkDigitAlgo, ISerialNumberParser serialNumberParser)
        {
            if (string.IsNullOrEmpty(name)) { throw new ArgumentNullException("name"); }
            if (string.IsNullOrEmpty(parentName)) { throw new ArgumentNullException("parentName"); }
            if (string.IsNullOrEmpty(trackingUrl)) { throw new ArgumentNullException("trackingUrl"); }
            _regex = regex ?? throw new ArgumentNullException("regex");
            _checkDigitAlgo = checkDigitAlgo ?? throw new ArgumentNullException("checkDigitAlgo");
            _serialNumberParser = serialNumberParser ?? throw new ArgumentNullException("serialNumberParser");

            Name = name;
            ParentName = parentName;
            TrackingUrl = trackingUrl;
        }
        #endregion


        #region Override Methods
        public override string ToString()
        {
            return Name;
        }
        #endregion

        #region Static Methods
        /// <summary>
        /// Reads in all carriers and returns the list of carrier data.
        /// </summary>
        public static List<CarrierBase> GetCarriers()
        {
            var allCarrierData = new List<CarrierBase>();
            // Every call re-reads and re-deserializes all resources; nothing is cached, and any
            // parse error propagates to the caller.
            var jsonCarriers = GetCarrierDataJson();
            foreach (var c in jsonCarriers)
            {
                var carrier = new CarrierBase(
                    c.Name,
                    c.ParentName,
                    c.TrackingUrl,
                    ParseRegex(c.Regex),
                    ParseCheckDigitAlgo(c.Validation.Checksum),
                    ParseSerialNumberFormat(c.Validation.SerialNumberFormat)
                )
                {
                    TestNumbers = c.TestNumbers
                };
                allCarrierData.Add(carrier);
            }

            return allCarrierData;
        }
        #endregion

        /// <summary>
        /// Throws for null or empty input before the try block; every failure after that, such as a
        /// missing group or an unparsable check digit, returns false.
        /// </summary>
        public bool Matches(string trackingNumber)
        {
            if (string.IsNullOrEmpty(trackingNumber)) { throw new ArgumentNullException("trackingNumber"); }
            try
            {
                var match = _regex.Match(trackingNumber);
                // Fewer than two groups means the pattern defines nothing beyond the whole match.
                if (!match.Success || match.Groups.Count < 2) { return false; }
                var serialNumber = _serialNumberParser.Apply(StripSpace(match.Groups[SerialNumber].Value));
                // A missing CheckDigit group yields an empty value, so int.Parse throws and the
                // catch returns false.
                var checkDigit = int.Parse(StripSpace(match.Groups[CheckDigit].Value));
                return _checkDigitAlgo.Apply(serialNumber, checkDigit);
            }
            catch
            {
                return false;
            }
        }
    }
}
