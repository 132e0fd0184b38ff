using System.IO;
using System.Reflection;
using Xunit;

namespace Evdavia.NET.WinUI.InspectExportFile.Tests
{
    public class ProgramTests
    {
        [Fact]
        public void AMissingFileIsSkippedWithoutAMessage()
        {
            MethodInfo main = typeof(Program).GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            main.Invoke(null, new object[] { new[] { Path.Combine(Path.GetTempPath(), "no-such-report.al_") } });
        }
    }
}
