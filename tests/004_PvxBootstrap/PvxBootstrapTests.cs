using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace PvxBootstrap.Tests
{
    // The bootstrap is copied into a fresh folder; a small script named like the interpreter
    // stands beside it and records the arguments it gets.
    public class PvxBootstrapTests : IDisposable
    {
        private readonly string _dir = Path.Combine(Path.GetTempPath(), "pvxboot" + Guid.NewGuid().ToString("N"));

        public PvxBootstrapTests()
        {
            Directory.CreateDirectory(_dir);
            File.Copy(typeof(PvxBootstrap).Assembly.Location, Path.Combine(_dir, "PvxBootstrap.exe"));
        }

        public void Dispose()
        {
            Directory.Delete(_dir, true);
        }

        private void WriteInterpreter()
        {
            string script = Path.Combine(_dir, "pvxwin64.exe");
            File.WriteAllText(script, "#!/bin/sh\nfor a in \"$@\"; do echo \"$a\"; done > \"$(dirname \"$0\")/args.txt\"\nexit 7\n");
            Process.Start("chmod", "+x \"" + script + "\"").WaitForExit();
        }

        private int RunBootstrap(string arguments)
        {
            using (var p = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(_dir, "PvxBootstrap.exe") + "\" " + arguments) { UseShellExecute = false }))
            {
                Assert.True(p.WaitForExit(20000));
                return p.ExitCode;
            }
        }

        [Fact]
        public void ServiceMode_ForwardsArgumentsAndReturnsChildExitCode()
        {
            WriteInterpreter();
            Assert.Equal(7, RunBootstrap("*prog \"two words\" -S"));
            Assert.Equal(new[] { "*prog", "two words", "-S" }, File.ReadAllLines(Path.Combine(_dir, "args.txt")));
        }

        [Fact]
        public void WithoutServiceFlag_ReturnsZeroWithoutWaiting()
        {
            WriteInterpreter();
            Assert.Equal(0, RunBootstrap("*prog"));
            string args = Path.Combine(_dir, "args.txt");
            for (int i = 0; i < 50 && !File.Exists(args); i++) System.Threading.Thread.Sleep(100);
            Assert.True(File.Exists(args));
        }

        [Fact]
        public void InterpreterMissing_ReturnsSystemErrorCode()
        {
            Assert.Equal(2, RunBootstrap("-s"));
        }
    }
}
