/*
 * Blocks the caller until a task ends while the current thread's dispatcher keeps processing
 * messages.
 */
using System;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace Sage.PaymentCenter.OAuth
{
    internal static class TaskExtension
    {
        public static void WaitWithPumping(this Task task)
        {
            if (task == null)
            {
                throw new ArgumentNullException("task");
            }
            var nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;
            // When the task finishes in any state, this ends the nested frame and posts an empty
            // high-priority call so PushFrame wakes and returns; exceptions stay on the task for
            // the caller to inspect.
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
