using System;
using System.IO;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Xunit;

// The bridge as a COM client reaches it: by ProgId, every call late-bound.
public class BridgeTests
{
    // The folder the callers name, written as they write it (backslashes; the run maps them).
    static readonly string Here = Path.GetDirectoryName(new Uri(typeof(BridgeTests).Assembly.CodeBase).LocalPath).Replace('/', '\\') + "\\";

    static object Call(object o, string name, params object[] args) => NewLateBinding.LateGet(o, null, name, args, null, null, null);

    [Fact]
    public void CreateObject_GivesBridgeThatLoadsMetabaseUpdatesAndPlanner()
    {
        object bridge = Interaction.CreateObject("SI.NET4.COM.Bridge");
        Assert.Equal("BRARARIO.NET4.COM.Bridge", bridge.GetType().FullName);
        Assert.NotNull(Call(bridge, "MetabaseUpdates", Here));
        Assert.Equal("BRARARIO.NET4.COM.SQLPlannerBridge", Call(bridge, "SQLPlanner", Here).GetType().FullName);
    }

    [Fact]
    public void GetObject_MissingAssembly_SaysSo()
    {
        object bridge = Interaction.CreateObject("SI.NET4.COM.Bridge");
        var e = Assert.ThrowsAny<Exception>(() => Call(bridge, "GetObject", Here + "NoSuch.dll", "X.Y", null));
        Assert.Contains("could not be found", (e.InnerException ?? e).Message);
    }
}
