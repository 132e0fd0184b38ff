using System.IO;
using BusinessObjects.CrystalReports.DotNetExternalCommand;
using DotNetExternalCommandAdapter;
using Microsoft.VisualBasic;
using Xunit;

public class CommandDllManagerTests
{
    static readonly string BinDir = Path.GetDirectoryName(typeof(SamplePlugIn).Assembly.Location);

    // The report engine creates the manager by its ProgId, as a COM client does.
    static ICommandDllManager CreateManager()
    {
        return (ICommandDllManager)Interaction.CreateObject("DotNetExternalCommandAdapter.Manager");
    }

    [Fact]
    public void LoadAllAssemblies_FindsThePlugInAndListsItsCommands()
    {
        string missing = Path.Combine(BinDir, "no-such-folder");
        ICommandDllInternal[] dlls = CreateManager().loadAllAssemblies("DotNetExternalCommandAdapter.Tests.dll", missing + ";" + BinDir);

        ICommandDllInternal dll = Assert.Single(dlls);
        Assert.Equal(CRCError.CRCNoError, dll.initialize(dll.getVersion()));
        Assert.Equal("Sample commands", dll.getDisplayName());
        ICommandInternal[] commands = dll.getAllCommands();
        Assert.Equal(new[] { "Export", "Mail" }, new[] { commands[0].getName(), commands[1].getName() });
        Assert.Equal(2, commands[1].getCommandType());
        Assert.Equal(CRMenuType.CRCAddInsMenu, commands[1].getMenuType());
        Assert.Equal(0, (long)commands[0].getBitmapHandle());

        Assert.Equal(CRCError.CRCBadArguments, dll.canDoCommand(2, new object[0]));
        Assert.Equal(CRCError.CRCNoError, dll.doCommand(2, new object[] { "to@example.com" }));
        Assert.Equal(2, SamplePlugIn.Done);
    }

    [Fact]
    public void LoadAllAssemblies_AFileThatIsNoAssemblyStopsTheSearch()
    {
        string dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        Directory.CreateDirectory(dir);
        File.WriteAllText(Path.Combine(dir, "broken.dll"), "not an assembly");
        try
        {
            Assert.Throws<DotNetExternalCommandException>(() => CreateManager().loadAllAssemblies("*.dll", dir));
        }
        finally
        {
            Directory.Delete(dir, true);
        }
    }
}
