/*
 * Lets queued dispatcher work run synchronously. DoEvents pushes a nested frame that keeps
 * processing until a Render-priority callback clears Continue.
 */
using System.Security.Permissions;
using System.Windows.Threading;

namespace PelvaNia.AT_AU.Util
{
    public static class DispatcherHelper
    {
        [SecurityPermissionAttribute(SecurityAction.Demand, Flags = SecurityPermissionFlag.UnmanagedCode)]
        public static void DoEvents()
        {
            DispatcherFrame frame = new DispatcherFrame();
            Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Render, 
                new DispatcherOperationCallback(ExitFrames), frame);
            // Items at Render priority or higher run before the exit callback. An
            // InvalidOperationException from PushFrame is swallowed.
            try { Dispatcher.PushFrame(frame); }
            catch (System.InvalidOperationException) { } 
        }

        private static object ExitFrames(object frame)
        {
            ((DispatcherFrame)frame).Continue = false;

            return null;
        }
    }
}
