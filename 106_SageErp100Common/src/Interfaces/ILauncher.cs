using System;
using log4net;

namespace Sage.Erp100.Common.Interfaces
{
    /// <summary>
    /// The launcher main window as the libraries and web tasks see it.
    /// </summary>
    public interface ILauncher
    {
        ILog Logger { get; }

        IntPtr WindowHandle { get; }

        string Title { get; set; }

        string HelpPath { get; set; }

        string CustomerId { get; set; }

        string CompanyCode { get; }

        bool ToolBarMode { get; }

        void ExitToolBarMode();

        void SendApiToken(string token);

        IWebConfig WebConfig { get; }

        IWebTaskManager WebManager { get; }

        IHomePage HomePage { get; }

        IUIState State { get; }
    }
}
