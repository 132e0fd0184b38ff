/*
 * Internal contract for a type that exposes its hosted PeachtreeWebViewBrowser.
 */
namespace PelvaNia.Payroll.SyncClient
{
    internal interface IWebViewDisplay
    {
        PeachtreeWebViewBrowser Browser { get; }
    }
}
