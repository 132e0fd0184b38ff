using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Threading;
using Sage.TaskSchedule;
using Xunit;

public class UpdaterTests
{
    [Fact]
    public void RunTaskNeedsTheUpdaterFile()
    {
        Assert.Throws<FileNotFoundException>(() => Updater.RunTask());
    }

    [Fact]
    public void UnsignedUpdaterIsRefused()
    {
        string file = Path.GetTempFileName();
        File.WriteAllBytes(file, new byte[] { 0x4d, 0x5a, 0 });
        try
        {
            MethodInfo verify = typeof(Updater).GetMethod("VerifySignature", BindingFlags.NonPublic | BindingFlags.Static);
            Assert.False((bool)verify.Invoke(null, new object[] { file }));
            Assert.False((bool)verify.Invoke(null, new object[] { typeof(Updater).Assembly.Location }));
        }
        finally { File.Delete(file); }
    }

    [Fact]
    public void CompatibilityLevelIsTheSameWithACommaDecimalSeparator()
    {
        MethodInfo level = typeof(TaskWrapper).GetMethod("GetTaskCompatibility", BindingFlags.NonPublic | BindingFlags.Static);
        CultureInfo saved = Thread.CurrentThread.CurrentCulture;
        try
        {
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
            object point = level.Invoke(null, null);
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            Assert.Equal(point, level.Invoke(null, null));
        }
        finally { Thread.CurrentThread.CurrentCulture = saved; }
    }
}
