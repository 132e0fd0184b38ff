using BICore;
using Xunit;

public class LaunchCommandLineTests
{
    // The command line the launcher hands the core: the mode word, then -I user and -J session variables.
    [Fact]
    public void LauncherCommandLineSplitsIntoSwitchesAfterTheMode()
    {
        var parts = (object[,])modMain.ParseCommandLine("ADMIN -Iadmin -J{TENANT_CODE=T1}{DBTYPE=2}");

        Assert.Equal("I", parts[1, 1]);
        Assert.Equal("admin", parts[2, 1]);
        Assert.Equal("J", parts[1, 2]);
        Assert.Equal("{TENANT_CODE=T1}{DBTYPE=2}", parts[2, 2]);
        Assert.Equal(2, parts.GetUpperBound(1));
    }

    // A bare mode word carries no switches: the parser gives no array.
    [Fact]
    public void ModeWordAloneGivesNoSwitches()
    {
        Assert.Null(modMain.ParseCommandLine("ADMIN"));
    }
}
