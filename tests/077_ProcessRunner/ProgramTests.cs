using System;
using System.Reflection;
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
