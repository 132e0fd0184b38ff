using Evdavia.NET.Integration.Code.Generator;
using Xunit;

public class CSharpTests
{
    [Fact]
    public void Snippets_FillTheTemplatesWithTheGivenValues()
    {
        Assert.Equal("ReportManager.NET.Manager ReportManager = new ReportManager.NET.Manager();", CSharp.SDKInstantiate());
        Assert.Equal("ReportManager.AddLanguage(\"en-GB\");", CSharp.SDKLanguage("en-GB"));
        Assert.Equal("ReportManager.ApplyHashMask(\"Region\", \"= 'North'\");", CSharp.SDKRowSecurity("Region", "= 'North'"));
        Assert.Equal("ReportManager.RunReport(-42);", CSharp.SDKRunReport(-42));
        Assert.Equal("ReportManager.SetTenant(\"T\");", CSharp.SDKSetTenant("T"));
        Assert.Equal("ReportManager.SetSystemUser(\"admin\");", CSharp.SDKSetSystemUser("admin"));
        Assert.Equal("ReportManager.Release();", CSharp.SDKRelease());

        string conn = CSharp.SDKSetConn("srv", "db", "sa", "pw");
        Assert.Contains("Connection.ConnectionString = \"Server=srv;Database=db;User Id=sa;Password=pw;\";", conn);
        Assert.EndsWith("ReportManager.Connection = Connection;", conn);
        Assert.DoesNotContain("@", conn);
    }

    [Theory]
    [InlineData(eEvdaviaModules.eReporManager, "ReportManager.LaunchReportManager();")]
    [InlineData(eEvdaviaModules.eAdminTool, "ReportManager.LaunchAdministratorTool();")]
    [InlineData(eEvdaviaModules.eReportViewer, "ReportManager.LaunchViewer();")]
    [InlineData(eEvdaviaModules.eReportOnlineCommunity, "ReportManager.LaunchCommunity();")]
    [InlineData((eEvdaviaModules)0, "ReportManager.();")]
    public void SDKLaunchModule_NamesTheLaunchMethodOfTheModule(eEvdaviaModules module, string snippet)
    {
        Assert.Equal(snippet, CSharp.SDKLaunchModule(module));
    }
}
