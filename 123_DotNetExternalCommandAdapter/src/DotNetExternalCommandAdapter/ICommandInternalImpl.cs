/*
 * Adapts one ICommand for COM callers. The name, ID and menu type pass straight through, while
 * managed bitmaps are turned into GDI bitmap handles.
 */
using System;
using System.Drawing;
namespace DotNetExternalCommandAdapter
{
    /// <summary>
    /// a wrapper of ICommand
    /// </summary>
    public class ICommandInternalImpl : ICommandInternal
    {
        private BusinessObjects.CrystalReports.DotNetExternalCommand.ICommand pCommand;
        public ICommandInternalImpl(BusinessObjects.CrystalReports.DotNetExternalCommand.ICommand pCommand_)
        {
            pCommand = pCommand_;
        }
        public String getName()
        {
            return pCommand.getDisplayName();
        }
        public int getCommandType()
        {
            // The command's ID is what callers receive as its command type.
            return pCommand.getCommandID();
        }
        public int getMenuType()
        {
            return pCommand.getMenuType();
        }
        public IntPtr getBitmapHandle()
        {
            Bitmap bitmap = pCommand.getBitmap();
            // GetHbitmap creates a new GDI bitmap on each call, which the caller owns and must
            // release with DeleteObject. If the command has no bitmap, the result is IntPtr.Zero.
            return (null == bitmap)?IntPtr.Zero:bitmap.GetHbitmap();
        }
        public IntPtr getLargeBitmapHandle()
        {
            Bitmap bitmap = pCommand.getLargeBitmap();
            return (null == bitmap) ? IntPtr.Zero : bitmap.GetHbitmap();
        }
        public String getDescription()
        {
            return pCommand.getDescription();
        }
    }
}
