using System.Linq;
using DevExpress.Skins;
using DevExpress.UserSkins;
using Xunit;

public class LauncherSkinsTests
{
    [Fact]
    public void RegisteringTheSkinAssemblyMakesItsSkinAvailable()
    {
        // The launcher loads LauncherSkins.dll and hands it to the skin manager at start.
        Assert.True(SkinManager.Default.RegisterAssembly(typeof(LauncherSkins).Assembly));
        var name = new LauncherSkins().SkinInfo1[0];
        Assert.Contains(SkinManager.Default.Skins, s => s.SkinName == name);
    }

    [Fact]
    public void SkinInfoCannotBeAlteredThroughAReturnedArray()
    {
        var skins = new LauncherSkins();
        var name = skins.SkinInfo1[0];
        skins.SkinInfo1[0] = "changed";
        Assert.Equal(name, skins.SkinInfo1.First());
    }
}
