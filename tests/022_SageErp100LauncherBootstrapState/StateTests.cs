using System;
using System.IO;
using Sage.Erp100.Launcher.BootstrapState;
using Xunit;

// The test host runs with a home folder of its own (see the project), so the personal state
// file is the tests' own.
public class StateTests : IDisposable
{
    static readonly string PersonalDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), StateDefaults.Path);
    static readonly string PersonalFile = Path.Combine(PersonalDir, StateDefaults.FileName);
    // The launcher folder beside the folder the library runs from, named as the library names it.
    static readonly string LauncherDir = Directory.GetParent(Path.GetDirectoryName(new Uri(typeof(State).Assembly.CodeBase).LocalPath)) + @"\launcher";
    static readonly string LauncherFile = Path.Combine(LauncherDir, StateDefaults.FileName);

    public StateTests()
    {
        Dispose();
    }

    public void Dispose()
    {
        if (Directory.Exists(PersonalDir)) Directory.Delete(PersonalDir, true);
        if (Directory.Exists(LauncherDir)) Directory.Delete(LauncherDir, true);
    }

    [Fact]
    public void Save_ThenLoad_GivesBackTheSavedState()
    {
        var state = new State(true);
        Assert.Equal(StateDefaults.NewLauncher, state.NewLauncher);
        Assert.Equal(StateDefaults.BrowserEmulation, state.BrowserEmulation);

        state.NewLauncher = "launcher.2020.exe";
        state.Selection = 2;
        state.Locked = true;
        state.Save();

        var loaded = new State(true);
        Assert.Equal("launcher.2020.exe", loaded.NewLauncher);
        Assert.Equal(2, loaded.Selection);
        Assert.True(loaded.Locked);
    }

    [Fact]
    public void Load_PersonalStateWinsButTheHigherBrowserEmulationIsKept()
    {
        Directory.CreateDirectory(PersonalDir);
        Directory.CreateDirectory(LauncherDir);
        File.WriteAllText(PersonalFile, "{\"NewLauncher\":\"mine.exe\",\"Selection\":2,\"BrowserEmulation\":10000}");
        File.WriteAllText(LauncherFile, "{\"NewLauncher\":\"folder.exe\",\"Selection\":5,\"BrowserEmulation\":11001}");

        var state = new State(true);
        Assert.Equal("mine.exe", state.NewLauncher);
        Assert.Equal(2, state.Selection);
        Assert.Equal(11001, state.BrowserEmulation);

        File.Delete(PersonalFile);
        Assert.Equal("folder.exe", new State(true).NewLauncher);
    }

    [Fact]
    public void Load_AMalformedFileGivesTheOtherFileOrTheDefaults()
    {
        Directory.CreateDirectory(PersonalDir);
        Directory.CreateDirectory(LauncherDir);
        File.WriteAllText(PersonalFile, "{ not json");
        File.WriteAllText(LauncherFile, "{\"NewLauncher\":\"folder.exe\",\"BrowserEmulation\":11001}");
        Assert.Equal("folder.exe", new State(true).NewLauncher);

        File.Delete(LauncherFile);
        var state = new State(true);
        Assert.Equal(StateDefaults.NewLauncher, state.NewLauncher);
        Assert.Equal(StateDefaults.BrowserEmulation, state.BrowserEmulation);
    }

    [Fact]
    public void Reset_RestoresTheDefaultsButKeepsTheLock()
    {
        var state = new State(false) { NewLauncher = "x.exe", Selection = 4, Locked = true };
        state.Reset();
        Assert.Equal(StateDefaults.NewLauncher, state.NewLauncher);
        Assert.Equal(StateDefaults.Selection, state.Selection);
        Assert.True(state.Locked);
    }
}
