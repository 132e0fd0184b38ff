/*
 * Fallback carrier whose TrackingUrl is a web search template. Parse uses only that URL; its own
 * Matches returns false because the pattern defines no group beyond the whole match.
 */
using System.Text.RegularExpressions;

namespace PackageTrack
{
    /// <summary>
    /// Used when the carrier is unknown.
    /// </summary>
    public class UnknownCarrier : CarrierBase
    {
        #region Constructors
        public UnknownCarrier() : base(
            "Unknown Carrier",
            "UNKNOWN",
            "https://www.google.com/search?q=package+track+%s",
            new Regex("[0-9]*"), new Dummy(),
            new DefaultSerialNumberParser())
        { }
        #endregion
    }
}
