using System;
using System.IO;
using System.Reflection;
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
}
