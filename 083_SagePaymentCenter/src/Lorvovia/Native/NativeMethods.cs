using System;
using System.Runtime.InteropServices;
using System.Text;

namespace Sage.PaymentCenter.Lorvovia.Native
{
    /// <summary>
    /// The WM_COPYDATA payload: dwData carries the message id, lpData the bytes.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    internal struct COPYDATASTRUCT
    {
        public IntPtr dwData;
        public int cbData;
        public IntPtr lpData;
    }

    /// <summary>
    /// Win32 calls that hand data to the running launcher: its window is found by a window
    /// property, data goes by WM_COPYDATA, the answer comes back as a global atom announced by a
    /// named event.
    /// </summary>
    internal static class NativeMethods
    {
        public delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lParam);

        [DllImport("user32.dll")]
        public static extern bool IsWindow(IntPtr hWnd);

        [DllImport("user32.dll", EntryPoint = "SendMessageW")]
        public static extern IntPtr SendCopyData(IntPtr hWnd, uint msg, IntPtr wParam, ref COPYDATASTRUCT lParam);

        [DllImport("user32.dll")]
        public static extern IntPtr GetDesktopWindow();

        [DllImport("user32.dll")]
        public static extern bool EnumWindows(EnumWindowsProc lpEnumFunc, IntPtr lParam);

        [DllImport("user32.dll", EntryPoint = "GetPropW", CharSet = CharSet.Unicode)]
        public static extern IntPtr GetProp(IntPtr hWnd, string lpString);

        [DllImport("kernel32.dll", EntryPoint = "CreateEventW", CharSet = CharSet.Unicode, SetLastError = true)]
        private static extern IntPtr CreateEvent(IntPtr lpEventAttributes, bool bManualReset, bool bInitialState, string lpName);

        /// <summary>
        /// Opens or creates the auto-reset event of that name in the global namespace.
        /// </summary>
        public static IntPtr CreateEvent(string eventName)
        {
            return CreateEvent(IntPtr.Zero, false, false, string.Format(Constants.GlobalFormat, eventName));
        }

        [DllImport("kernel32.dll")]
        public static extern bool CloseHandle(IntPtr hObject);

        [DllImport("kernel32.dll")]
        public static extern bool SetEvent(IntPtr hEvent);

        [DllImport("kernel32.dll")]
        public static extern bool ResetEvent(IntPtr hEvent);

        [DllImport("kernel32.dll", EntryPoint = "WaitForSingleObject")]
        private static extern uint WaitForSingleObjectNative(IntPtr hHandle, int dwMilliseconds);

        /// <summary>
        /// True when the object was signalled within the timeout.
        /// </summary>
        public static bool WaitForSingleObject(IntPtr handle, int timeout)
        {
            return WaitForSingleObjectNative(handle, timeout) == 0;
        }

        [DllImport("kernel32.dll", EntryPoint = "GlobalGetAtomNameW", CharSet = CharSet.Unicode)]
        private static extern uint GlobalGetAtomName(ushort nAtom, StringBuilder lpBuffer, int nSize);

        /// <summary>
        /// The string of a global atom, empty when the atom is unknown.
        /// </summary>
        public static string GlobalGetAtom(ushort atom)
        {
            var buffer = new StringBuilder(256);
            return GlobalGetAtomName(atom, buffer, buffer.Capacity) == 0 ? string.Empty : buffer.ToString();
        }
    }
}
