using System.Reflection;
using Xunit;

namespace MyGacUtil.Tests
{
    public class CRGacUtilTests
    {
        [Theory]
        [InlineData("")]
        [InlineData("a.dll b.dll")]
        public void Main_NeedsExactlyOneAssemblyPath(string commandLine)
        {
            var args = commandLine.Split(new[] { ' ' }, System.StringSplitOptions.RemoveEmptyEntries);
            var main = typeof(CRGacUtil).GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static);
            Assert.Equal(-1, main.Invoke(null, new object[] { args }));
        }
    }
}
