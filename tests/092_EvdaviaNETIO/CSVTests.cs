using System.IO;
using Evdavia.NET.IO;
using Xunit;

public class CSVTests
{
    [Fact]
    public void ToArray_ReadsQuotedFieldsAndDropsShortRows()
    {
        string file = Path.GetTempFileName();
        File.WriteAllText(file, "Key,Text\nOK,\"Yes, go\"\nshort\nNO,\"say \"\"no\"\"\",extra\n");
        string[,] table = new CSV().ToArray(file);
        Assert.Equal(3, table.GetLength(0));
        Assert.Equal(2, table.GetLength(1));
        Assert.Equal("Yes, go", table[1, 1]);
        Assert.Equal("NO", table[2, 0]);
    }
}
