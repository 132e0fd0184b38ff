using Xunit;

namespace GARMEFEN.Tests
{
    [Collection("repository")]
    public class MetadataTests
    {
        // The first connection list made sets the program's configuration from the repository string it is given.
        [Fact]
        public void TheFirstConnectionListSetsTheConfigurationFromItsRepository()
        {
            var kept = modAdmin.GConfig;
            modAdmin.GConfig = null;
            try
            {
                new CCon("Driver=SQLite3;Database=ledger.db");
                Assert.Equal("Driver=SQLite3;Database=ledger.db", modAdmin.GConfig.SVDConnectionString);
            }
            finally { modAdmin.GConfig = kept; }
        }
    }
}
