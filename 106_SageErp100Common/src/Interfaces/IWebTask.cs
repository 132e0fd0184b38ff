using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using DevExpress.XtraTab;

namespace Sage.Erp100.Common.Interfaces
{
    /// <summary>
    /// One web page shown in a tab of the launcher.
    /// </summary>
    public interface IWebTask : IDisposable
    {
        Task WaitForReady();

        void Navigate(bool forward);

        void Navigate(string address, string postData = null);

        void SetFocus();

        bool CanGoBack { get; }

        bool CanGoForward { get; }

        bool NoCache { get; set; }

        string Address { get; }

        XtraTabPage Page { get; }

        int FocusIndex { get; set; }

        int DefaultImage { get; set; }

        IWebTaskManager Manager { get; }

        bool IsLegacy { get; }

        bool IsDisposed { get; }

        bool IsMerchantPage { get; set; }

        bool IsDownloading { get; }
    }

    /// <summary>
    /// The tab control of web pages and the tasks on it.
    /// </summary>
    public interface IWebTaskManager
    {
        void SetControlState(bool canGoBack, bool canGoForward);

        void SetCustomImages();

        IList<string> Addresses { get; }

        int Count { get; }

        ILauncher Launcher { get; }

        void NavigateExternal(string address);

        IWebTask Navigate(string address, string postData = null, bool isMerchantPage = false);

        IWebTask Navigate(Uri address, string postData = null);

        void Reload(IWebTask task, bool legacy = true);

        void CloseAllUserBased();

        void CloseAllExcept(IXtraTabPage page);

        void Close(IXtraTabPage page);

        void Close(IWebTask task);

        void Shutdown();

        XtraTabControl TabControl { get; }

        bool IsShuttingDown { get; }
    }
}
