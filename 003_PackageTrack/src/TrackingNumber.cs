/*
 * Turns a tracking number into a tracking URL, or an HTML link to one, by testing it against every
 * carrier definition. The chosen carrier's URL template gets the number in place of "%s", with
 * spaces removed and URL-escaped. With no match, the unknown-carrier search template is used.
 */
using PackageTrack.Interfaces;
using System;
using System.Linq;
using System.Net;
using System.Reflection;

namespace PackageTrack
{
    /// <summary>
    /// Representation of a tracking number.
    /// </summary>
    public class TrackingNumber : ITrackingNumber
    {
        #region Contants
        private const string LinkValue = "<a href=\"{0}\">{1}</a>";
        private const string TagValue = "%s";
        private const string Space = " ";
        #endregion

        #region Private Static Methods
        private static string StripSpace(string value)
        {
            return value.Replace(Space, string.Empty);
        }
        #endregion

        public TrackingNumber()
        {
            // Hooks the assembly resolver before any carrier work; repeat calls do nothing once it
            // is attached.
            AssemblyResolver.Initialize();
        }

        #region Public Methods
        /// <summary>
        /// Given a tracking number, returns a string containing the url to track.
        /// </summary>
        /// <param name="trackingNumber">The tracking number from the package.</param>
        public string Parse(string trackingNumber)
        {
            if (string.IsNullOrEmpty(trackingNumber)) { throw new ArgumentNullException(nameof(trackingNumber)); }
            // Carriers are reloaded from the embedded resources on every call and are kept in
            // resource order.
            var matchingCarriers = CarrierBase.GetCarriers().Where(c => c.Matches(trackingNumber)).ToList();
            CarrierBase carrier;
            if (matchingCarriers.Count > 0)
            {
                // When exactly two carriers match and either has this name, the second match is
                // taken whichever one it is.
                if (matchingCarriers.Count == 2 && matchingCarriers.Any(m => m.Name.Equals("FedEx SmartPost")))
                {
                    carrier = matchingCarriers[1];
                }
                else
                {
                    carrier = matchingCarriers[0];
                }
            }
            else
            {
                carrier = new UnknownCarrier();
            }

            // For "12 34", the text "1234" replaces every "%s" in the template.
            return carrier.TrackingUrl.Replace(TagValue, Uri.EscapeDataString(StripSpace(trackingNumber)));
        }
        public string ParseToHtml(string trackingNumber)
        {
            string trackingUrl = Parse(trackingNumber);
            // Both the URL and the original number, spaces included, are HTML-encoded before they
            // go into the anchor.
            return string.Format(LinkValue, WebUtility.HtmlEncode(trackingUrl), WebUtility.HtmlEncode(trackingNumber));
        }
        #endregion


    }

}
