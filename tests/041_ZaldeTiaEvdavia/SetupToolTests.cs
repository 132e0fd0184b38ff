using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

// The tool runs as an installer runs it, on a machine registry of the test's own
// (MONO_REGISTRY_PATH); Mono keeps each key there as a folder named in lower case, with its
// values in values.xml.
public class SetupToolTests : IDisposable
{
    private static readonly string[] Versions = { "14.0", "15.0", "16.0" };
    private readonly string _registry = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

    public void Dispose() => Directory.Delete(_registry, true);

    private string Run(string args)
    {
        var start = new ProcessStartInfo("mono", "ZaldeTia.Evdavia.exe " + args)
        {
            WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory, UseShellExecute = false, RedirectStandardError = true
        };
        start.EnvironmentVariables["MONO_REGISTRY_PATH"] = _registry;
        using (var tool = Process.Start(start))
        {
            Assert.True(tool.WaitForExit(20000));
            return tool.StandardError.ReadToEnd().Trim();
        }
    }

    private string Key(string key) => Path.Combine(_registry, "LocalMachine", key.ToLowerInvariant().Replace('\\', '/'));

    private string Value(string key, string name)
    {
        string file = Path.Combine(Key(key), "values.xml");
        return File.Exists(file) ? XDocument.Load(file).Root.Elements("value").SingleOrDefault(v => (string)v.Attribute("name") == name)?.Value : null;
    }

    private static string UserSettings(string version) => $@"SOFTWARE\Microsoft\Office\{version}\User Settings\SIGenerator";

    [Fact]
    public void ExcelEntriesWrittenOnceAndInstallWithRemoveRefused()
    {
        // The add-in as its own set-up registers it for Excel.
        const string addIn = @"Software\Microsoft\Office\Excel\Addins\SIGenerator";
        Directory.CreateDirectory(Key(addIn));
        File.WriteAllText(Path.Combine(Key(addIn), "values.xml"), "<values><value name=\"LoadBehavior\" type=\"int\">3</value></values>");

        Assert.Equal("", Run("-EXCEL"));
        foreach (string version in Versions)
        {
            Assert.Equal("3", Value(UserSettings(version) + @"\Create\" + addIn, "LoadBehavior"));
            Assert.Equal("1", Value(UserSettings(version), "Count"));
        }
        var keys = Directory.GetDirectories(_registry, "*", SearchOption.AllDirectories);

        // Run again, it adds no key; the count goes up, so Office copies the entries again.
        Run("-EXCEL");
        Assert.Equal(keys, Directory.GetDirectories(_registry, "*", SearchOption.AllDirectories));
        Assert.Equal("2", Value(UserSettings("16.0"), "Count"));

        Assert.Equal("Cannot install and remove Excel propagation entries in the same operation", Run("-EXCEL -UEXCEL"));
        Assert.Equal(keys, Directory.GetDirectories(_registry, "*", SearchOption.AllDirectories));
        Assert.Equal("2", Value(UserSettings("16.0"), "Count"));
    }

    [Fact]
    public void TrustAllThenReset()
    {
        const string prompting = @"SOFTWARE\MICROSOFT\.NETFramework\Security\TrustManager\PromptingLevel";
        // A trust switch is applied at once and stops the other operations of the run.
        Run("-TRUSTALL -EXCEL");
        Assert.Equal(new[] { "Enabled", "Enabled", "Enabled" }, new[] { "MyComputer", "Internet", "UntrustedSites" }.Select(zone => Value(prompting, zone)));
        Assert.Null(Value(UserSettings("16.0"), "Count"));

        Run("-TRUSTRESET");
        Assert.Equal("AuthenticodeRequired", Value(prompting, "Internet"));
        Assert.Equal("Enabled", Value(prompting, "LocalIntranet"));
    }

    [Fact]
    public void TrustResetDisablesUntrustedSites()
    {
        const string prompting = @"SOFTWARE\MICROSOFT\.NETFramework\Security\TrustManager\PromptingLevel";
        Run("-TRUSTRESET");
        Assert.Equal(new[] { "AuthenticodeRequired", "Enabled", "Disabled" }, new[] { "Internet", "TrustedSites", "UntrustedSites" }.Select(zone => Value(prompting, zone)));
    }
}
