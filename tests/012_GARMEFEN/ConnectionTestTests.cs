using Xunit;

namespace GARMEFEN.Tests
{
    public class ConnectionTestTests
    {
        // The connection diagnostic connects: a string naming a driver that is not installed fails it.
        [Fact]
        public void ADriverThatDoesNotExistFailsTheConnectionTest()
        {
            var test = new ALTestConnection("no such driver", "Driver=NoSuchDriver;Database=ledger.db");
            Assert.False(test.RunTest());
            Assert.Contains("NoSuchDriver", test.Exception.Message);
        }
    }
}
