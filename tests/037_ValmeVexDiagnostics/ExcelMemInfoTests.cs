using System;
using System.Diagnostics;
using Microsoft.Office.Interop.Excel;
using ValmeVex.Diagnostics;
using Xunit;

public class ExcelMemInfoTests
{
    [Fact]
    public void CeilingNeedsTheExcelVersionOfTheHostProcess()
    {
        var app = new Application();
        string version = Process.GetCurrentProcess().MainModule.FileVersionInfo.ProductVersion ?? "";
        if (version.Contains("."))
        {
            // Inside a versioned host (Excel) the first reading is the throttled 0.
            Assert.Equal(0, new ExcelMemInfo(app).GetPercentageOfMaxRamUsed());
        }
        else
        {
            // The runtime here carries no dotted file version, so there is no Excel major version to choose a ceiling by.
            Assert.ThrowsAny<SystemException>(() => new ExcelMemInfo(app));
        }
    }
}
