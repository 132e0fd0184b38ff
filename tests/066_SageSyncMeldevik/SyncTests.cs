using System;
using Microsoft.VisualBasic;
using PelvaNia.Payroll.SyncClient;
using Xunit;

public class SyncTests
{
    [Fact]
    public void ComDriver_WithoutSignInAddress_RefusesBeforeAnyDialog()
    {
        var client = (ISyncClient)Interaction.CreateObject("PelvaNia.Payroll.SyncClient.SyncDriver.2");
        var ex = Assert.Throws<Exception>(() => client.Authenticate());
        Assert.Equal("Authentication sync URL is not set.", ex.InnerException.Message);
    }
}
