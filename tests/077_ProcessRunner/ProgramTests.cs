using System;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Threading;
using Xunit;

namespace ProcessRunner.Tests
{
    public class ProgramTests
    {
        private static object Call(string name, params object[] args)
        {
            try
            {
                return typeof(Program).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Static).Invoke(null, args);
            }
            catch (TargetInvocationException ex)
            {
                throw ex.InnerException;
            }
        }

        [Fact]
        public void Run_StartsTheProgramWithItsArguments()
        {
            string done = Path.Combine(Path.GetTempPath(), "processrunner-" + Guid.NewGuid().ToString("N"));
            string exe = Path.Combine(Path.GetDirectoryName(typeof(Program).Assembly.Location), "ProcessRunner.exe");
            using (var p = Process.Start(new ProcessStartInfo("mono", "\"" + exe + "\" /bin/sh \"-c 'echo ran > " + done + "'\" false") { UseShellExecute = false }))
            {
                Assert.True(p.WaitForExit(20000));
                Assert.Equal(0, p.ExitCode);
            }
            for (int i = 0; i < 100 && !File.Exists(done); i++)
                Thread.Sleep(100);
            Assert.Equal("ran", File.ReadAllText(done).Trim());
            File.Delete(done);
        }

        [Fact]
        public void Arguments_MissingOnesAreEmptyOrFalse()
        {
            var args = new[] { "/bin/app", "-x", "TRUE" };
            Assert.Equal("-x", Call("ExtractString", args, 1));
            Assert.Equal(string.Empty, Call("ExtractString", new[] { "/bin/app" }, 1));
            Assert.Equal(true, Call("ExtractBool", args, 2));
            Assert.Equal(false, Call("ExtractBool", new[] { "/bin/app", "-x" }, 2));
        }

        [Fact]
        public void WaitForMsiFlag_NotTrueOrFalse_Throws()
        {
            Assert.Throws<FormatException>(() => Call("ExtractBool", new[] { "/bin/app", "", "maybe" }, 2));
        }
    }
}
