using System;
using System.IO;
using System.Linq;
using System.Text;
using Crystal.Utility;
using OpenMcdf;
using Xunit;

public class ReportsTests : IDisposable
{
    readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

    public ReportsTests() { Directory.CreateDirectory(Path.Combine(_dir, "sub")); }

    public void Dispose() { Directory.Delete(_dir, true); }

    // A report file: a compound file whose summary stream holds the keywords as UTF-16 text.
    void Report(string name, string keywords)
    {
        using (var root = RootStorage.Create(Path.Combine(_dir, name), OpenMcdf.Version.V3, StorageModeFlags.None))
        {
            using (var design = root.CreateStream("Contents"))
                design.Write(new byte[] { 1, 2, 3 }, 0, 3);
            using (var summary = root.CreateStream("\u0005SummaryInformation"))
            {
                byte[] text = Encoding.Unicode.GetBytes("Title\0" + keywords + "\0\0");
                summary.Write(text, 0, text.Length);
            }
        }
    }

    [Fact]
    public void ConversionNoteIsRead()
    {
        Report("done.rpt", "Converted to 2024.1");
        Report(Path.Combine("sub", "old.rpt"), "Customer list");
        File.WriteAllText(Path.Combine(_dir, "broken.rpt"), "not a compound file");
        File.WriteAllText(Path.Combine(_dir, "notes.txt"), "Converted to 1");

        var found = Reports.GetFileKeywords(_dir).OrderBy(k => k.FileName).ToList();
        Assert.Equal(2, found.Count);
        Assert.Equal("Converted to 2024.1", found[0].Keywords);
        Assert.EndsWith("done.rpt", found[0].FileName);
        Assert.Equal("", found[1].Keywords);
    }

    [Fact]
    public void BadFolderIsRefused()
    {
        Assert.Throws<ArgumentNullException>(() => Reports.GetFileKeywords(""));
        Assert.Throws<DirectoryNotFoundException>(() => Reports.GetFileKeywords(Path.Combine(_dir, "missing")));
    }
}
