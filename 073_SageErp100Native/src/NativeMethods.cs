using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;

namespace Sage.Erp100.Native
{
    /// <summary>
    /// Win32 declarations of the launcher family. Away from Windows the window, property and atom
    /// calls are answered by the process's own windows (the Windows Forms windowing layer), so a
    /// handle that names no window of this process is not a window.
    /// </summary>
    public static class NativeMethods
    {
        public const uint WM_SYSCOMMAND = 0x0112;
        public const int SC_RESTORE = 0xF120;
        public const uint SWP_SHOWWINDOW = 0x0040;

        /// <summary>
        /// WM_LBUTTONDOWN, WM_RBUTTONDOWN, WM_MBUTTONDOWN and WM_XBUTTONDOWN.
        /// </summary>
        public static readonly int[] MOUSEDOWN_MESSAGES = { 0x0201, 0x0204, 0x0207, 0x020B };

        public delegate bool EnumWindowsProc(IntPtr hWnd, IntPtr lParam);

        [Flags]
        public enum FileMapProtection : uint
        {
            PageReadWrite = 0x04,
            SectionCommit = 0x8000000
        }

        [Flags]
        public enum FileMapAccess : uint
        {
            FileMapAllAccess = 0xF001F
        }

        public enum ExtendedNameFormat
        {
            SamCompatible = 2
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct RECT
        {
            public int Left;
            public int Top;
            public int Right;
            public int Bottom;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct POINT
        {
            public int x;
            public int y;
        }

        [StructLayout(LayoutKind.Sequential)]
        public struct MinMaxInfo
        {
            public POINT ptReserved;
            public POINT ptMaxSize;
            public POINT ptMaxPosition;
            public POINT ptMinTrackSize;
            public POINT ptMaxTrackSize;
        }

        [StructLayout(LayoutKind.Sequential)]
        private struct MONITORINFO
        {
            public int cbSize;
            public RECT rcMonitor;
            public RECT rcWork;
            public uint dwFlags;
        }

        private static readonly bool OnWindows = Environment.OSVersion.Platform == PlatformID.Win32NT;
        private static readonly ConcurrentDictionary<Tuple<IntPtr, string>, IntPtr> Props = new ConcurrentDictionary<Tuple<IntPtr, string>, IntPtr>();
        private static readonly List<string> Atoms = new List<string>();
        private const ushort AtomBase = 0xC000;

        /// <summary>
        /// The message calls of the windowing layer that Windows Forms runs on away from Windows.
        /// </summary>
        private static MethodInfo XplatMethod(string name) =>
            typeof(Control).Assembly.GetType("System.Windows.Forms.XplatUI")?.GetMethod(name, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic, null,
                new[] { typeof(IntPtr), typeof(Control).Assembly.GetType("System.Windows.Forms.Msg"), typeof(IntPtr), typeof(IntPtr) }, null);

        private static object XplatMessage(uint msg) =>
            Enum.ToObject(typeof(Control).Assembly.GetType("System.Windows.Forms.Msg"), (int)msg);

        #region Windows

        public static bool IsWindow(IntPtr hWnd) => OnWindows ? Win32IsWindow(hWnd) : hWnd != IntPtr.Zero && Control.FromHandle(hWnd) != null;

        public static bool PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam)
        {
            if (OnWindows) return Win32PostMessage(hWnd, msg, wParam, lParam);
            if (!IsWindow(hWnd)) return false;
            return (bool)XplatMethod("PostMessage").Invoke(null, new[] { hWnd, XplatMessage(msg), wParam, lParam });
        }

        public static IntPtr SendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam)
        {
            if (OnWindows) return Win32SendMessage(hWnd, msg, wParam, lParam);
            if (!IsWindow(hWnd)) return IntPtr.Zero;
            return (IntPtr)XplatMethod("SendMessage").Invoke(null, new[] { hWnd, XplatMessage(msg), wParam, lParam });
        }

        public static IntPtr GetProp(IntPtr hWnd, string name)
        {
            if (OnWindows) return Win32GetProp(hWnd, name);
            return Props.TryGetValue(Tuple.Create(hWnd, name), out var value) ? value : IntPtr.Zero;
        }

        public static bool SetProp(IntPtr hWnd, string name, IntPtr data)
        {
            if (OnWindows) return Win32SetProp(hWnd, name, data);
            if (!IsWindow(hWnd)) return false;
            Props[Tuple.Create(hWnd, name)] = data;
            return true;
        }

        public static IntPtr RemoveProp(IntPtr hWnd, string name)
        {
            if (OnWindows) return Win32RemoveProp(hWnd, name);
            return Props.TryRemove(Tuple.Create(hWnd, name), out var value) ? value : IntPtr.Zero;
        }

        /// <summary>
        /// The top-level windows.
        /// </summary>
        public static IntPtr[] EnumWindows()
        {
            var list = new List<IntPtr>();
            if (OnWindows)
                Win32EnumWindows((hWnd, lParam) => { list.Add(hWnd); return true; }, IntPtr.Zero);
            else
                foreach (Form form in Application.OpenForms)
                    list.Add(form.Handle);
            return list.ToArray();
        }

        public static uint GetDoubleClickTime() => OnWindows ? Win32GetDoubleClickTime() : (uint)SystemInformation.DoubleClickTime;

        public static bool AllowSetForegroundWindow(int dwProcessId) => !OnWindows || Win32AllowSetForegroundWindow(dwProcessId);

        [DllImport("user32.dll", EntryPoint = "IsWindow")]
        private static extern bool Win32IsWindow(IntPtr hWnd);

        [DllImport("user32.dll", EntryPoint = "PostMessage", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern bool Win32PostMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll", EntryPoint = "SendMessage", CharSet = CharSet.Auto)]
        private static extern IntPtr Win32SendMessage(IntPtr hWnd, uint msg, IntPtr wParam, IntPtr lParam);

        [DllImport("user32.dll", EntryPoint = "GetProp", CharSet = CharSet.Auto)]
        private static extern IntPtr Win32GetProp(IntPtr hWnd, string lpString);

        [DllImport("user32.dll", EntryPoint = "SetProp", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern bool Win32SetProp(IntPtr hWnd, string lpString, IntPtr hData);

        [DllImport("user32.dll", EntryPoint = "RemoveProp", CharSet = CharSet.Auto)]
        private static extern IntPtr Win32RemoveProp(IntPtr hWnd, string lpString);

        [DllImport("user32.dll", EntryPoint = "EnumWindows")]
        private static extern bool Win32EnumWindows(EnumWindowsProc lpEnumFunc, IntPtr lParam);

        [DllImport("user32.dll", EntryPoint = "GetDoubleClickTime")]
        private static extern uint Win32GetDoubleClickTime();

        [DllImport("user32.dll", EntryPoint = "AllowSetForegroundWindow")]
        private static extern bool Win32AllowSetForegroundWindow(int dwProcessId);

        [DllImport("user32.dll")]
        public static extern bool EnumThreadWindows(uint dwThreadId, EnumWindowsProc lpfn, IntPtr lParam);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr FindWindowEx(IntPtr hwndParent, IntPtr hwndChildAfter, string lpszClass, string lpszWindow);

        [DllImport("user32.dll")]
        public static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint lpdwProcessId);

        [DllImport("user32.dll")]
        public static extern bool AttachThreadInput(uint idAttach, uint idAttachTo, bool fAttach);

        [DllImport("user32.dll", EntryPoint = "GetWindowLongPtr")]
        public static extern IntPtr GetLongPtr(IntPtr hWnd, int nIndex);

        [DllImport("user32.dll", EntryPoint = "SetWindowLongPtr")]
        public static extern IntPtr SetLongPtr(IntPtr hWnd, int nIndex, IntPtr dwNewLong);

        [DllImport("user32.dll")]
        public static extern bool GetWindowRect(IntPtr hWnd, ref RECT lpRect);

        [DllImport("user32.dll")]
        private static extern IntPtr MonitorFromWindow(IntPtr hwnd, uint dwFlags);

        [DllImport("user32.dll")]
        private static extern bool GetMonitorInfo(IntPtr hMonitor, ref MONITORINFO lpmi);

        /// <summary>
        /// The bounds of the monitor nearest the window, or its working area.
        /// </summary>
        public static bool GetMonitorRect(IntPtr hWnd, ref RECT rect, bool workArea)
        {
            var info = new MONITORINFO { cbSize = Marshal.SizeOf(typeof(MONITORINFO)) };
            // 2 is MONITOR_DEFAULTTONEAREST.
            if (!GetMonitorInfo(MonitorFromWindow(hWnd, 2), ref info))
                return false;
            rect = workArea ? info.rcWork : info.rcMonitor;
            return true;
        }

        [DllImport("user32.dll")]
        public static extern bool SetWindowPos(IntPtr hWnd, IntPtr hWndInsertAfter, int x, int y, int cx, int cy, uint uFlags);

        [DllImport("user32.dll")]
        public static extern bool ShowWindow(IntPtr hWnd, int nCmdShow);

        [DllImport("user32.dll")]
        public static extern bool IsIconic(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern bool IsWindowVisible(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern bool IsWindowEnabled(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern bool SetForegroundWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern IntPtr SetActiveWindow(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern IntPtr SetFocus(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern IntPtr GetParent(IntPtr hWnd);

        [DllImport("user32.dll")]
        public static extern IntPtr SetParent(IntPtr hWndChild, IntPtr hWndNewParent);

        [DllImport("user32.dll")]
        public static extern IntPtr GetWindow(IntPtr hWnd, uint uCmd);

        [DllImport("user32.dll", CharSet = CharSet.Auto)]
        public static extern int GetWindowText(IntPtr hWnd, StringBuilder lpString, int nMaxCount);

        /// <summary>
        /// The point packed into a message parameter: x in the low word, y in the high word.
        /// </summary>
        public static Point GETPOINT(IntPtr value)
        {
            var v = value.ToInt64();
            return new Point((short)(v & 0xFFFF), (short)((v >> 16) & 0xFFFF));
        }

        #endregion

        #region Atoms

        public static ushort GlobalAddAtom(string value)
        {
            if (OnWindows) return Win32GlobalAddAtom(value);
            lock (Atoms)
            {
                var index = Atoms.IndexOf(value);
                if (index < 0)
                {
                    index = Atoms.Count;
                    Atoms.Add(value);
                }
                return (ushort)(AtomBase + index);
            }
        }

        public static ushort GlobalDeleteAtom(ushort atom)
        {
            if (OnWindows) return Win32GlobalDeleteAtom(atom);
            lock (Atoms)
            {
                var index = atom - AtomBase;
                if (index < 0 || index >= Atoms.Count) return atom;
                Atoms[index] = null;
                return 0;
            }
        }

        /// <summary>
        /// The string of the global atom passed in a message parameter.
        /// </summary>
        public static string AtomToStr(IntPtr atom)
        {
            if (OnWindows)
            {
                var builder = new StringBuilder(1024);
                var length = Win32GlobalGetAtomName((ushort)atom.ToInt32(), builder, builder.Capacity);
                return length > 0 ? builder.ToString(0, length) : string.Empty;
            }
            lock (Atoms)
            {
                var index = atom.ToInt32() - AtomBase;
                return index >= 0 && index < Atoms.Count ? Atoms[index] ?? string.Empty : string.Empty;
            }
        }

        [DllImport("kernel32.dll", EntryPoint = "GlobalAddAtom", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern ushort Win32GlobalAddAtom(string lpString);

        [DllImport("kernel32.dll", EntryPoint = "GlobalDeleteAtom", SetLastError = true)]
        private static extern ushort Win32GlobalDeleteAtom(ushort nAtom);

        [DllImport("kernel32.dll", EntryPoint = "GlobalGetAtomName", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern int Win32GlobalGetAtomName(ushort nAtom, StringBuilder lpBuffer, int nSize);

        #endregion

        #region Kernel objects

        /// <summary>
        /// A named manual-reset event, not signalled.
        /// </summary>
        public static IntPtr CreateEvent(string name) => OnWindows ? Win32CreateEvent(IntPtr.Zero, true, false, name) : IntPtr.Zero;

        [DllImport("kernel32.dll", EntryPoint = "CreateEvent", CharSet = CharSet.Auto, SetLastError = true)]
        private static extern IntPtr Win32CreateEvent(IntPtr lpEventAttributes, bool bManualReset, bool bInitialState, string lpName);

        [DllImport("kernel32.dll")]
        public static extern bool SetEvent(IntPtr hEvent);

        [DllImport("kernel32.dll")]
        public static extern bool ResetEvent(IntPtr hEvent);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool CloseHandle(IntPtr hObject);

        [DllImport("kernel32.dll", CharSet = CharSet.Auto, SetLastError = true)]
        public static extern IntPtr CreateFileMapping(IntPtr hFile, IntPtr lpFileMappingAttributes, FileMapProtection flProtect, uint dwMaximumSizeHigh, uint dwMaximumSizeLow, string lpName);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern IntPtr MapViewOfFile(IntPtr hFileMappingObject, FileMapAccess dwDesiredAccess, uint dwFileOffsetHigh, uint dwFileOffsetLow, UIntPtr dwNumberOfBytesToMap);

        [DllImport("kernel32.dll", SetLastError = true)]
        public static extern bool UnmapViewOfFile(IntPtr lpBaseAddress);

        public static int GetLastError() => Marshal.GetLastWin32Error();

        [DllImport("kernel32.dll")]
        public static extern IntPtr GetCurrentProcess();

        [DllImport("kernel32.dll")]
        public static extern bool SetProcessWorkingSetSize(IntPtr hProcess, UIntPtr dwMinimumWorkingSetSize, UIntPtr dwMaximumWorkingSetSize);

        #endregion

        #region Shell, user and files

        [DllImport("shell32.dll", CharSet = CharSet.Auto)]
        public static extern IntPtr ShellExecute(IntPtr hwnd, string lpOperation, string lpFile, string lpParameters, string lpDirectory, int nShowCmd);

        [DllImport("secur32.dll", EntryPoint = "GetUserNameEx", CharSet = CharSet.Auto)]
        private static extern bool Win32GetUserNameEx(ExtendedNameFormat nameFormat, StringBuilder userName, ref uint userNameSize);

        public static string GetUserNameEx(ExtendedNameFormat format)
        {
            if (!OnWindows) return Environment.UserDomainName + "\\" + Environment.UserName;
            var size = 1024u;
            var builder = new StringBuilder((int)size);
            return Win32GetUserNameEx(format, builder, ref size) ? builder.ToString() : null;
        }

        /// <summary>
        /// Sets a variable in the user's environment, which programs started later inherit.
        /// </summary>
        public static void SetUserEnvValue(string name, string value)
        {
            Environment.SetEnvironmentVariable(name, value, EnvironmentVariableTarget.User);
            Environment.SetEnvironmentVariable(name, value);
        }

        public static void RemoveUserEnvValue(string name) => SetUserEnvValue(name, null);

        /// <summary>
        /// The last write time of the file as a file time, or -1 when the file is absent.
        /// </summary>
        public static long GetFileLastWriteTime(string fileName)
        {
            try
            {
                return File.Exists(fileName) ? File.GetLastWriteTimeUtc(fileName).ToFileTimeUtc() : -1L;
            }
            catch (Exception)
            {
                return -1L;
            }
        }

        #endregion
    }
}
