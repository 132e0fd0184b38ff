using Evdavia.NET.Integration;
using Evdavia.NET.Integration.Interfaces;
using Xunit;

public class BaseTests
{
    class PartnerEvents : Base.MyApplicationEvents { }

    [Fact]
    public void DefaultHooksLetTheHostGoAheadAndKeepItsOwnErrorHandling()
    {
        IEvdaviaEvents events = new PartnerEvents();

        Assert.True(events.EventsDisabled);
        // The launcher starts a tool only on Continue; the core stops only on eAbort.
        Assert.Equal(ContinuationAction.Continue, events.BeforeReportManagerLaunch(false, "repo", "erp"));
        Assert.NotEqual(ContinuationAction.eAbort, events.BeforeStartup(eCoreRunMode.eClient, true));
        Assert.Equal(ErrorHandlerContinuation.eNotHandled, events.ReportExecutionError(1, "src", "desc", "", 0, 0, true));
    }
}
