using System;
using System.IO;
using Evdavia.NET.ReportTreeInterfaces;
using Evdavia.NET.WinUI.ReportingTrees;
using Xunit;

public class ReportingTreeControlTests
{
    [Fact]
    public void ATreeWithABlankUnitNameIsNotSaved()
    {
        string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString()) + Path.DirectorySeparatorChar;
        ITreeEntity root = new ReportTreeEntity("1", "Group", "1000 TO 5999");
        ((ReportTreeEntity)root).AddChild(new ReportTreeEntity("2", " ", "4000 TO 4999"));
        using (var tree = new ucReportingTree(dir, ref root, true, true))
        {
            var ex = Assert.Throws<Exception>(() => tree.SaveTree());
            Assert.Equal("One or more Reporting Tree Units need to have a name filled in before saving.", ex.Message);
        }
        Assert.False(File.Exists(dir + "Group.tre"));
    }
}
