using System.Linq;
using BRARARIO.COM4;
using Evdavia.NET.Tests;
using Xunit;

// The SDK as a COM client sets it up: the folder of the SDK's assemblies, the tenant, the user.
public class SDKTests
{
    [Fact]
    public void ReportsAreListedForTheTenant()
    {
        using (new SampleRepository())
        {
            var sdk = new SDK { SDKAssemblyPath = SampleRepository.Folder.Replace('/', '\\'), TenantCode = "BR1", SystemUser = "admin", DatabaseCatalog = "Ledger" };
            // Branch One does not see the report granted to HQ alone; its published reports leave out the draft.
            Assert.Equal(new[] { "Balance Sheet", "Draft Budget", "Income Statement" }, sdk.Reports.Cast<Report>().Select(r => r.Name));
            Assert.Equal(new[] { "Balance Sheet", "Income Statement" }, sdk.PublishedReports.Cast<Report>().Select(r => r.Name).OrderBy(n => n));
        }
    }
}
