using System;
using System.Windows.Forms;

namespace Sage.WebAuthenticationBroker.Utility
{
    /// <summary>
    /// A wrapper to share a window handle between processes.
    /// </summary>
    public class WindowWrapper : IWin32Window
    {
        /// <summary>
        /// The handle is stored unchecked. The wrapper does not own the window and never releases
        /// it.
        /// </summary>
        private readonly IntPtr _hwnd;

        /// <summary>
        /// Initializes an instance of the <see cref="WindowWrapper"/> class with
        /// a specified window handle.
        /// </summary>
        /// <param name="handle">A handle to the window to be wrapped.</param>
        public WindowWrapper(IntPtr handle)
        { _hwnd = handle; }

        /// <summary>
        /// Gets the internal window handle for the wrapper.
        /// </summary>
        /// <returns>
        /// The <see cref="IntPtr"/> representing the wrapped window handle..
        /// </returns>
        public IntPtr Handle => _hwnd;
    }
}
