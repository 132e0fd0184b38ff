/*
 * Keeps a process-wide count of wait-cursor requests so the cursor shows while any request is
 * open.
 */
using System.Windows.Forms;

namespace Sage.PaymentCenter.OAuth
{
    internal static class WaitState
    {
        private static int _refCount;

        public static void Show()
        {
            _refCount++;
            Application.UseWaitCursor = true;
        }

        /// <summary>
        /// Ignores calls at zero, so an extra Hide cannot push the count negative; e.g. two Show
        /// calls need two Hide calls before the cursor clears.
        /// </summary>
        public static void Hide()
        {
            if (_refCount == 0)
            {
                return;
            }
            _refCount--;
            if (_refCount == 0)
            {
                Application.UseWaitCursor = false;
            }
        }

        /// <summary>
        /// Drops every open request at once, whatever the count.
        /// </summary>
        public static void HideFinal()
        {
            _refCount = 0;
            Application.UseWaitCursor = false;
        }

        public static bool Active
        {
            get { return _refCount > 0; }
        }
    }
}
