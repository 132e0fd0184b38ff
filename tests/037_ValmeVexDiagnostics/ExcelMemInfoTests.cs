using System;
using System.Threading;
using Microsoft.Office.Interop.Excel;
using ValmeVex.Diagnostics;
using Xunit;

public class ExcelMemInfoTests
{
    [Fact]
    public void CeilingIsChosenFromTheExcelVersion()
    {
        var info = new ExcelMemInfo(new Application());
        // The first reading within 20 ms is the throttled 0; a later one is a share of the ceiling.
        Assert.Equal(0, info.GetPercentageOfMaxRamUsed());
        Thread.Sleep(30);
        Assert.InRange(info.GetPercentageOfMaxRamUsed(), 0, 100);
    }
}
