// Ignore Spelling: mshtml mshtmldispid

using System.Security.Permissions;
using System.Threading;
using System.Windows.Forms;

namespace Sage.WebAuthenticationBroker.Utility
{
    /// <summary>
    /// Keeps a process-wide count of Show calls so the Windows Forms wait cursor stays on until
    /// every Show has a matching Hide.
    /// </summary>
    internal static class WaitState
    {
        private static volatile int _refCount = 0;

        public static void Show()
        {
            Interlocked.Increment(ref _refCount);
            Application.UseWaitCursor = true;
        }

        public static void Hide()
        {
            // Hide calls at zero are ignored, so the count never goes below zero.
            if (_refCount == 0)
            {
                return;
            }

            Interlocked.Decrement(ref _refCount);

            if (_refCount == 0)
            {
                Application.UseWaitCursor = false;
            }
        }

        /// <summary>
        /// Clears the cursor and the count at once, however many Show calls are outstanding.
        /// </summary>
        public static void HideFinal()
        {
            _refCount = 0;
            Application.UseWaitCursor = false;
        }

        public static bool Active
        {
            get
            {
                return _refCount > 0;
            }
        }
    }
}
