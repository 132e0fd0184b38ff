using System;
using System.Runtime.InteropServices;
namespace BusinessObjects.CrystalReports.DotNetExternalCommand
{
    /// <summary>
    /// .NET internal interface between a host app and command DLLs.
    /// </summary>
    [ComVisible(false)]
    public interface ICommand
    {
        /// <summary>
        /// commands info.
        /// </summary>
        String getDisplayName();
        /// <summary>
        /// Command ID passed back to canDoCommand and doCommand on the owning library.
        /// </summary>
        int getCommandID();
        /// <summary>
        /// May return null, in which case the host receives a zero handle.
        /// </summary>
        System.Drawing.Bitmap getBitmap();
        System.Drawing.Bitmap getLargeBitmap();
        String getDescription();
        /// <summary>
        /// One of the CRMenuType values.
        /// </summary>
        int getMenuType();
    }
}
