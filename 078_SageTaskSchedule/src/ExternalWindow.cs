using System;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Sage.TaskSchedule
{
    /// <summary>
    ///     Fakes a Win32 window using the Active Window time. The way this logic works is that we know that we
    ///     are being invoked by Task Scheduler and that we should never have an active window or foreground
    ///     window when our code executes. This window is used to set a temporary parent for a window so that
    ///     the window will be displayed next to the user where they can see it if this executable has been
    ///     inadvertently launched on the console (e.g., a parent has failed to detach its console window).
    /// </summary>
    internal sealed class ExternalWindow : IWin32Window
    {
        public ExternalWindow()
        {
            InitializeHandle();
        }

        public IntPtr Handle { get; private set; }

        /// <summary>
        ///     Gets the external window handle from the active or foreground window. Since we have a fake
        ///     window, we don't need a real handle - all we need is a top-level window handle as the
        ///     parent.
        /// </summary>
        private void InitializeHandle()
        {
            // GetActiveWindow only sees windows attached to this thread's message queue; zero
            // falls through to the foreground window.
            IntPtr handle = NativeMethods.GetActiveWindow();
            if (handle != IntPtr.Zero)
            {
                // Climb to the outermost window, since GetParent returns zero only when there is
                // no parent or owner left; the result is used as a top-level owner.
                for (IntPtr parent = NativeMethods.GetParent(handle); parent != IntPtr.Zero; parent = NativeMethods.GetParent(handle))
                {
                    handle = parent;
                }

                Handle = handle;
                return;
            }

            // The foreground window may belong to another process; it serves only as the owner.
            handle = NativeMethods.GetForegroundWindow();
            if (handle != IntPtr.Zero)
            {
                Handle = handle;
                return;
            }

            // Last resort when neither lookup finds a window.
            Handle = NativeMethods.GetDesktopWindow();
        }
    }

    /// <summary>
    ///     We don't gain anything by using pInvoke other than boatloads of Native Code analyzer errors. So manually pull
    ///     these four functions from the user32.dll and call it a day.
    /// </summary>
    /// <seealso cref="https://github.com/microsoft/win32metadata/blob/master/generation/WinSDK/RecompiledIdlHeaders/um/winuser.cs"/>
    internal static class NativeMethods
    {
        [DllImport("user32.dll", EntryPoint = "GetActiveWindow")]
        internal static extern IntPtr GetActiveWindow();

        [DllImport("user32.dll", EntryPoint = "GetForegroundWindow")]
        internal static extern IntPtr GetForegroundWindow();

        [DllImport("user32.dll", EntryPoint = "GetDesktopWindow")]
        internal static extern IntPtr GetDesktopWindow();

        /// <summary>
        /// ExactSpelling is required because GetParent has no A or W variant.
        /// </summary>
        [DllImport("user32.dll", CallingConvention = CallingConvention.Winapi, CharSet = CharSet.Auto, ExactSpelling = true)]
        internal static extern IntPtr GetParent(IntPtr hWnd);
    }
}
