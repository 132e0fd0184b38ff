/*
 * Waits for a task to finish while the current WPF dispatcher keeps pumping messages, using a
 * nested frame that the task itself ends.
 */
using System.Threading.Tasks;
using System;
using System.Windows.Threading;

namespace Sage.WebAuthenticationBroker.Extensions
{
    public static class TaskExtension
    {
        public static void WaitWithPumping(this Task task)
        {
            if (task == null) throw new ArgumentNullException(nameof(task));

            var nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;

            // The dispatcher was captured on the calling thread because this continuation may run
            // on another thread. The empty Send-priority call wakes that dispatcher so PushFrame
            // sees that Continue is false and returns.
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
