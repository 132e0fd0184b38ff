using System.IO;
using Sage.Erp100.Launcher.State;
using Xunit;

public class WebConfigTests
{
    [Fact]
    public void ParsesSectionsAndSkipsCommentsAndBadLines()
    {
        var file = Path.GetTempFileName();
        try
        {
            File.WriteAllLines(file, new[]
            {
                "http://before.header/",
                "[Integration]",
                "; a comment",
                "HomePage=http://127.0.0.1/home",
                "NoValue=",
                "[LaunchExternal]",
                "  http://127.0.0.1/external  ",
                "[BlockNewWindow]",
                "http://127.0.0.1/block",
                "[Unknown]",
                "http://127.0.0.1/ignored",
                "[RemapRedirect]",
                "http://127.0.0.1/go?to="
            });
            var config = new WebConfig(file);

            Assert.Equal("http://127.0.0.1/home", config.IntergationUrl("HOMEPAGE"));
            Assert.Equal(string.Empty, config.IntergationUrl("NoValue"));
            Assert.NotEqual(string.Empty, config.IntergationUrl("SpsMerchant"));
            Assert.True(config.IsExternalLaunch("http://127.0.0.1/external/page.html"));
            Assert.False(config.IsExternalLaunch("http://before.header/"));
            Assert.True(config.BlockPopups("http://127.0.0.1/block/x"));
            Assert.False(config.BlockPopups("http://127.0.0.1/ignored"));
            Assert.Equal("http://127.0.0.1/target", config.RemapRedirect("http://127.0.0.1/go?to=http://127.0.0.1/target"));
            Assert.Equal("http://127.0.0.1/other", config.RemapRedirect("http://127.0.0.1/other"));

            // A missing file is no error: nothing is loaded.
            var none = new WebConfig(file + ".missing");
            Assert.Equal(string.Empty, none.IntergationUrl("HomePage"));
            Assert.NotEqual(string.Empty, none.IntergationUrl("SpsMerchant"));
            Assert.NotEqual(string.Empty, none.IntergationUrl("SpsDashboard"));
        }
        finally
        {
            File.Delete(file);
        }
    }

    [Fact]
    public void ARepeatedIntegrationKeyKeepsTheLastValueAndTheRestOfTheFile()
    {
        var file = Path.GetTempFileName();
        try
        {
            File.WriteAllLines(file, new[]
            {
                "[Integration]",
                "HomePage=http://127.0.0.1/old",
                "HomePage=http://127.0.0.1/home",
                "[LaunchExternal]",
                "http://127.0.0.1/external"
            });
            var config = new WebConfig(file);

            Assert.Equal("http://127.0.0.1/home", config.IntergationUrl("HomePage"));
            Assert.True(config.IsExternalLaunch("http://127.0.0.1/external/page.html"));
        }
        finally
        {
            File.Delete(file);
        }
    }
}
