using System;
using System.Diagnostics;
using System.IO;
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

    // The start as the launcher's scheduler calls it: -RU runs a report unattended, so errors go to
    // the unattended log, not to a dialog. The partner's bridge gives no integration key, and the
    // start stops there, at loading the integration.
    [Fact]
    public void UnattendedRunWithoutIntegrationKeyLogsTheRefusal()
    {
        string root = AppDomain.CurrentDomain.BaseDirectory;
        while (!File.Exists(Path.Combine(root, "Enterprise.sln"))) root = Path.GetDirectoryName(root.TrimEnd('/'));
        string log = Path.Combine(modSharedData.GetUserDataFolder(), "BICoreUnattended.Log");
        int start = File.Exists(log) ? File.ReadAllText(log).Length : 0;
        var run = new ProcessStartInfo("mono", "BICore.exe -RU1") { WorkingDirectory = Path.Combine(root, "out"), UseShellExecute = false };
        run.EnvironmentVariables["MONO_IOMAP"] = "all";
        using (var p = Process.Start(run))
        {
            Assert.True(p.WaitForExit(60000));
            Assert.Equal(1, p.ExitCode);
        }
        Assert.Contains("No integration key was returned", File.ReadAllText(log).Substring(start));
    }
}
