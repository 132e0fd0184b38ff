using System;
namespace DotNetExternalCommandAdapter
{
    /// <summary>
    /// a wrapper of ICommand, for dnEC DLL's internal use.
    /// </summary>
    [System.Runtime.InteropServices.Guid("E8159FD2-8A32-44fa-9BD4-DCCA9117D074")]
    [System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsDual)]
    public interface ICommandInternal
    {
        /// <summary>
        /// Display name of the command.
        /// </summary>
        String getName();
        /// <summary>
        /// The command ID used with canDoCommand and doCommand.
        /// </summary>
        int getCommandType();
        int getMenuType();
        /// <summary>
        /// A zero handle means no bitmap. A non-zero handle belongs to the caller.
        /// </summary>
        IntPtr getBitmapHandle();
        IntPtr getLargeBitmapHandle();
        String getDescription();
    }
} // DotNetExternalCommandAdapter namespace
