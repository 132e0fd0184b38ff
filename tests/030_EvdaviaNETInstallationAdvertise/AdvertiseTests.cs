using System;
using System.Diagnostics;
using System.IO;
using System.Xml;
using Xunit;

// The advertiser runs as the installer runs it, on a machine registry of the test's own
// (MONO_REGISTRY_PATH), where Mono keeps the values of a key in its folder's values.xml.
public class AdvertiseTests : IDisposable
{
    private readonly string _registry = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    private readonly string _folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/');

    public void Dispose() => Directory.Delete(_registry, true);

    private string Advertise(string args = "")
    {
        var start = new ProcessStartInfo("mono", "\"" + Path.Combine(_folder, "Evdavia.NET.Installation.Advertise.exe") + "\" " + args) { UseShellExecute = false };
        start.EnvironmentVariables["MONO_REGISTRY_PATH"] = _registry;
        using (var advertiser = Process.Start(start))
            Assert.True(advertiser.WaitForExit(20000));
        var values = new XmlDocument();
        values.Load(Path.Combine(_registry, "LocalMachine", "software", "evdavia (pty) ltd", "bicore", "values.xml"));
        return values.SelectSingleNode("/values/value[@name='AppPaths']").InnerText;
    }

    [Fact]
    public void PathAddedOnceAndRemoved()
    {
        Assert.Equal(_folder, Advertise());
        Assert.Equal(_folder, Advertise());
        Assert.Equal("", Advertise("-U"));
    }
}
