using System;
using System.IO;
using Evdavia.NET.Globalization;
using Xunit;

public class ResourcesTests
{
    [Fact]
    public void Strings_LoadsALanguageFileIntoAStringTable()
    {
        string file = Path.GetTempFileName();
        File.WriteAllText(file, "KEY,TEXT\nMSG_OK,\"Done, all saved\"\nMSG_NO,Nothing to do\n");
        string[,] table = new Resources().Strings(file);
        Assert.Equal(3, table.GetLength(0));
        Assert.Equal("MSG_NO", table[2, 0]);
        Assert.Equal("Done, all saved", table[1, 1]);
    }

    [Fact]
    public void Strings_NamesTheFileWhenItCannotBeRead()
    {
        string file = Path.Combine(Path.GetTempPath(), "no-such-language.csv");
        var ex = Assert.Throws<Exception>(() => new Resources().Strings(file));
        Assert.StartsWith("Load of resource file [" + file + "] failed.", ex.Message);
    }
}
