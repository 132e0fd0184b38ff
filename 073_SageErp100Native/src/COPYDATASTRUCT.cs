/*
 * Mirrors the Win32 COPYDATASTRUCT, keeping its field order, for passing data with WM_COPYDATA.
 */
using System;
using System.Runtime.InteropServices;

namespace Sage.Erp100.Native
{
    [StructLayout(LayoutKind.Sequential)]
    public struct COPYDATASTRUCT
    {
        public IntPtr dwData;
        /// <summary>
        /// Number of bytes in the buffer that lpData points to.
        /// </summary>
        public int cbData;
        public IntPtr lpData;
    }
}
