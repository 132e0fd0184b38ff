/*
 * Lists navigation options as single bits, so several can be combined with bitwise OR into one
 * int.
 */
namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Each member is a distinct power of two, but the enum has no Flags attribute, so a combined
    /// value's ToString prints a number.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1027:MarkEnumsWithFlags", Justification = "Enum type specified by external component.")]
    public enum BrowserNavConstants : int
    {
        navOpenInNewWindow = 1,
        navNoHistory = 2,
        navNoReadFromCache = 4,
        navNoWriteToCache = 8,
        navAllowAutosearch = 16,
        navBrowserBar = 32,
        navHyperlink = 64,
        navEnforceRestricted = 128,
        navNewWindowsManaged = 256,
        navUntrustedForDownload = 512,
        navTrustedForActiveX = 1024,
        navOpenInNewTab = 2048,
        navOpenInBackgroundTab = 4096,
        navKeepWordWheelText = 8192,
        navVirtualTab = 16384,
        navBlockRedirectsXDomain = 32768,
        /// <summary>
        /// The highest bit is 65536, so all 17 members fit in the int base type.
        /// </summary>
        navOpenNewForegroundTab = 65536,
    }
}
