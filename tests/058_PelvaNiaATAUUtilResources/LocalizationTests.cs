using Xunit;

namespace PelvaNia.AT_AU.Util.Resources.Tests
{
    public class LocalizationTests
    {
        [Theory]
        [InlineData("About", "About")]
        [InlineData("BalloonNotificationText", "Performing check for available updates.")]
        [InlineData("NoSuchKey", "NoSuchKey - Localization Key Missing")]
        public void GetStringFindsTheTextOrMarksTheKeyMissing(string key, string expected)
        {
            Assert.Equal(expected, Localization.GetString(key));
        }
    }
}
