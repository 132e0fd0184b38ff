/*
 * Blocks until a task finishes while running a nested dispatcher frame, so the calling thread
 * keeps handling window messages in the meantime.
 */
using System;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace Sage.PaymentCenter
{
    internal static class TaskExtension
    {
        public static void WaitWithPumping(this Task task)
        {
            if (task == null)
                throw new ArgumentNullException("task");

            DispatcherFrame nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;
            // The empty Send-priority call wakes the frame so PushFrame sees Continue false and
            // returns.
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
