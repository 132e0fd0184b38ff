using System.Threading.Tasks;
using System.Windows.Forms;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Handle counting a wait cursor (they can't be nested - ever).
    /// </summary>
    public static class WaitCursor
    {
        /// <summary>
        /// Show the wait cursor.
        /// </summary>
        public static void Show()
        {
            // The cursor is turned on even if the increment fails.
            try { _count++; }
            finally { Application.UseWaitCursor = true; }
        }

        /// <summary>
        /// Show the internal waitcursor for a couple of seconds (used in UI),
        /// then turn it off.
        /// </summary>
        /// <param name="control">Any valid UI control object.</param>
        /// <param name="millisdeconds">The number of milliseconds to show it for.</param>
        public static void ShowTimed(Control control, int millisdeconds)
        {
            Show();
            Task.Run(async () =>
            {
                await Task.Delay(millisdeconds);
            }).ContinueWith(t => control.BeginInvoke(new DoHide(Hide)));
        }

        /// <summary>
        /// Hide the wait indicator used when it is done.
        /// </summary>
        public static void Hide()
        {
            // The count never goes below zero, and the cursor stays on until every Show has a
            // matching Hide.
            try { if (_count > 0) _count--; }
            finally { Application.UseWaitCursor = _count > 0; }
        }

        private delegate void DoHide();
        /// <summary>
        /// Volatile does not make ++ or -- atomic, so calls are expected to come from the UI
        /// thread.
        /// </summary>
        private static volatile int _count = 0;
    }
}
