using System;
using System.Linq;
using Xunit;

namespace PackageTrack.Tests
{
    public class TrackingNumberTests
    {
        [Theory]
        [InlineData("1Z5R89390357567127", "https://www.ups.com/track?tracknum=1Z5R89390357567127")]
        [InlineData("1Z 999 AA1 01 2345 6784", "https://www.ups.com/track?tracknum=1Z999AA10123456784")]
        [InlineData("987654321010", "https://www.fedex.com/fedextrack/?tracknumbers=987654321010")]
        [InlineData("02123456789012345674", "https://www.fedex.com/fedextrack/?tracknumbers=02123456789012345674")]
        [InlineData("94001118992231000017", "https://tools.usps.com/go/TrackConfirmAction?tLabels=94001118992231000017")]
        [InlineData("RR123456785US", "https://tools.usps.com/go/TrackConfirmAction?tLabels=RR123456785US")]
        [InlineData("1234567891", "https://www.dhl.com/en/express/tracking.html?AWB=1234567891")]
        [InlineData("TBA123456789012", "https://track.amazon.com/tracking/TBA123456789012")]
        public void Parse_GivesTheCarrierUrl(string number, string url)
        {
            Assert.Equal(url, new TrackingNumber().Parse(number));
        }

        [Fact]
        public void Parse_SmartPostAndUspsBothMatch_TakesTheSecondMatch()
        {
            var matches = CarrierBase.GetCarriers().Where(c => c.Matches("9202123456789012345674")).Select(c => c.Name).ToList();
            Assert.Equal(new[] { "FedEx SmartPost", "USPS 22" }, matches);
            Assert.StartsWith("https://tools.usps.com/", new TrackingNumber().Parse("9202123456789012345674"));
        }

        [Theory]
        [InlineData("1Z5R89390357567128")]   // wrong check digit
        [InlineData("12-345")]                // no carrier's pattern
        public void Parse_NoCarrierMatches_FallsBackToUnknownCarrier(string number)
        {
            Assert.Equal("https://www.google.com/search?q=package+track+" + Uri.EscapeDataString(number),
                new TrackingNumber().Parse(number));
        }

        [Fact]
        public void ParseToHtml_EncodesUrlAndNumber()
        {
            Assert.Equal("<a href=\"https://www.google.com/search?q=package+track+a%26b\">a&amp;b</a>",
                new TrackingNumber().ParseToHtml("a&b"));
        }

        [Fact]
        public void Parse_Empty_Throws()
        {
            Assert.Throws<ArgumentNullException>(() => new TrackingNumber().Parse(""));
        }

        [Fact]
        public void Carriers_AcceptTheirValidAndRejectTheirInvalidTestNumbers()
        {
            var carriers = CarrierBase.GetCarriers();
            Assert.Equal(8, carriers.Count);
            foreach (var carrier in carriers)
            {
                Assert.All(carrier.TestNumbers.Valid, n => Assert.True(carrier.Matches(n), carrier.Name + " " + n));
                Assert.All(carrier.TestNumbers.Invalid, n => Assert.False(carrier.Matches(n), carrier.Name + " " + n));
            }
        }
    }
}
