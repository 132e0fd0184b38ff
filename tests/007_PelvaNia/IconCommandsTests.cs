using System;
using PelvaNia.AT_AU.SysTray.Commands;
using Xunit;

namespace PelvaNia.AT_AU.SysTray.Tests
{
    public class IconCommandsTests
    {
        [Fact]
        public void DoubleClickCommandRunsItsActionAndKeepsFailuresFromTheIcon()
        {
            int opened = 0;
            var open = new IconCommands(p => opened++, p => true);
            Assert.True(open.CanExecute(null));
            open.Execute(null);
            Assert.Equal(1, opened);

            var failing = new IconCommands(p => throw new InvalidOperationException("console missing"), p => throw new InvalidOperationException("no state"));
            Assert.True(failing.CanExecute(null));
            failing.Execute(null);
            Assert.False(new IconCommands(p => { }, p => false).CanExecute(null));
        }
    }
}
