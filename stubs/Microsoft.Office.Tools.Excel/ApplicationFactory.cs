// Stands in for the Visual Studio Tools for Office Excel library: the factory Excel's add-in host
// hands an add-in, giving it the running Excel (the in-memory stand-in), task panes and ribbons.
using System;
using Microsoft.Office.Tools.Ribbon;

namespace Microsoft.Office.Tools.Excel
{
    public interface ApplicationFactory : Factory { }

    /// <summary>The factory the host creates for an add-in it starts.</summary>
    public class ApplicationFactoryClass : ApplicationFactory
    {
        private readonly RibbonFactory _ribbons = new RibbonFactory();

        public CustomTaskPaneCollection CreateCustomTaskPaneCollection(object host, object hostContext, string primaryCookie, string identifier, object containerComponent)
            => new CustomTaskPaneCollection();

        public RibbonFactory GetRibbonFactory() => _ribbons;

        /// <summary>The host item named by the cookie: "Application" is the running Excel.</summary>
        public object GetHostObject(Type type, string cookie) =>
            cookie == "Application" ? new Microsoft.Office.Interop.Excel.GlobalClass().Application
                                    : throw new ArgumentException("Unknown host item " + cookie);
    }
}
