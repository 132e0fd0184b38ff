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

    // A resource file as a spreadsheet saves it (one byte a character) keeps a plus sign and an
    // accented letter as they are.
    [Fact]
    public void ToArray_KeepsPlusSignsAndAccentedLetters()
    {
        string file = Path.GetTempFileName();
        File.WriteAllBytes(file, System.Text.Encoding.GetEncoding(28591).GetBytes("Key,Text\r\nCOPY,Ctrl+C copies\r\nCAFE,Caf\u00e9 A+B\r\n"));
        string[,] table = new CSV().ToArray(file);
        Assert.Equal("Ctrl+C copies", table[1, 1]);
        Assert.Equal("Caf\u00e9 A+B", table[2, 1]);
    }
}
