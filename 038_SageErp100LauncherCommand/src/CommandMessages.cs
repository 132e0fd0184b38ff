/*
 * Window message numbers: WmProvidex is WM_USER (0x0400) and carries every launcher command; the
 * other two are standard Win32 messages.
 */
using System;
using Sage.Erp100.Native;


namespace Sage.Erp100.Launcher.Command
{
    public static class CommandMessages
    {
        public const UInt32 WmShowWindow = 0x0018;
        public const UInt32 WmProvidex = 0x0400;
        public const UInt32 WmCopyData = 0x004A;
    }    
}
