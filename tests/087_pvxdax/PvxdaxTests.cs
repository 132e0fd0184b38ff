using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using pvxdax;
using pvxdax.Constants;
using Xunit;

public class DateFilterTests
{
    static DateFilter Filter(int operand)
    {
        Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
        var filter = new DateFilter();
        filter.SetOverride(2024, 3, 13); // a Wednesday
        filter.Operand = operand;
        return filter;
    }

    [Theory]
    [InlineData(DateOperands.Today, "20240313", "20240313", false)]
    [InlineData(DateOperands.LastWeek, "20240303", "20240309", true)]
    [InlineData(DateOperands.LastMonth, "20240201", "20240229", true)]
    [InlineData(DateOperands.NextMonth, "20240401", "20240430", true)]
    [InlineData(DateOperands.Last120Days, "00010101", "20231114", true)]
    public void RangeForOperand(int operand, string start, string end, bool isRange)
    {
        var filter = Filter(operand);
        Assert.Equal(start, filter.StartDate);
        Assert.Equal(end, filter.EndDate);
        Assert.Equal(isRange, filter.IsRange);
    }

    [Fact]
    public void BadOperandAndBadOverrideFallBack()
    {
        var filter = Filter(99);
        Assert.Equal(DateOperands.Today, filter.Operand);
        Assert.Equal("Today", filter.OperandDescription);
        filter.SetOverride(2024, 2, 30);
        Assert.False(filter.IsOverridden);
        Assert.Equal(DateTime.Now.ToString("yyyyMMdd"), filter.StartDate);
        Assert.Equal(DateOperands.Last120Days + 1, filter.Operands.Count);
        Assert.Equal("Last 7 Days", filter.Operands.Item(DateOperands.Last7Days).ToString());
    }
}

public class FileSystemObjectTests : IDisposable
{
    readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

    public FileSystemObjectTests()
    {
        Directory.CreateDirectory(Path.Combine(_dir, "sub"));
        File.WriteAllText(Path.Combine(_dir, "b.txt"), "1234567890");
        File.WriteAllText(Path.Combine(_dir, "a.csv"), "12");
        File.WriteAllText(Path.Combine(_dir, "sub", "c.txt"), "12345");
    }

    public void Dispose() { Directory.Delete(_dir, true); }

    [Fact]
    public void QuerySortedAndFiltered()
    {
        var fso = new FileSystemObject();
        Assert.Equal(3, fso.Query(_dir, "*.*", true, 4));
        Assert.Equal(new[] { "a.csv", "c.txt", "b.txt" }, Enumerable.Range(0, fso.Count).Select(i => fso.Item(i).Name));
        fso.FilterList("Extension = .txt");
        fso.FilterList("Size >= 6");
        Assert.Equal(1, fso.Count);
        Assert.Equal("b.txt", fso.Item(0).Name);
        Assert.Equal(10, fso.Item(0).Size);

        Assert.Equal(1, fso.Query(_dir, "*.txt", false, 2));
        fso.FilterList("Colour = red");
        Assert.Equal(1, fso.Count);
    }

    [Fact]
    public void BadQueriesFindNothing()
    {
        var fso = new FileSystemObject();
        Assert.Equal(0, fso.Query(Path.Combine(_dir, "missing"), "*.*", true, 1));
        Assert.Equal(0, fso.Query(_dir, "sub\\*.txt", true, 1));
        Assert.True(fso.Copy("", "x"));
        Assert.False(fso.Move("a.csv", " "));
        Assert.Equal(-1, FileSystemObject.GetDiskSpaceFree(""));
    }

    [Fact]
    public void SizeOfFileOver4GiB()
    {
        using (var fs = File.Create(Path.Combine(_dir, "big.bin")))
            fs.SetLength(5L << 30);
        var fso = new FileSystemObject();
        Assert.Equal(1, fso.Query(_dir, "*.bin", false, 1));
        Assert.Equal(5L << 30, fso.Item(0).Size);
    }

    [Fact]
    public void MissingClassFileFindsNothing()
    {
        using (var cls = new PvxClass(_dir))
            Assert.Null(cls.Find("GL_Account"));
        Assert.Throws<ArgumentNullException>(() => new PvxClass(""));
    }
}
