using System.Reflection;
using System.Windows.Forms;

namespace RenteTo.ReportConversion {
    internal static class ListViewExtensions {
        /// <summary>
        /// Turns the list view's double buffering on or off, so it does not flicker while the
        /// search adds items from the worker thread.
        /// </summary>
        public static void DoubleBuffering(this ListView listView, bool enable) {
            typeof(Control).GetProperty("DoubleBuffered", BindingFlags.Instance | BindingFlags.NonPublic).SetValue(listView, enable, null);
        }
    }
}
