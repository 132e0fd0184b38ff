using System;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace Sage.Pep.Thread
{
    /// <summary>
    /// A Task extension that allows the UI thread to pump Windows messages while the task is running.
    /// </summary>
    internal static class TaskExtension
    {
        /// <summary>
        /// Pumps Windows message on the main thread while waiting for a Task to finish.
        /// </summary>
        /// <param name="task">Task being waited on.</param>
        public static void WaitWithPumping(this Task task)
        {
            // Checked before any frame is pushed, so a null task fails at once and does not leave
            // the caller inside a message loop.
            if (task == null)
            {
                throw new ArgumentNullException("task");
            }

            var nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;

            // The continuation must be registered before PushFrame, which blocks until Continue is
            // false. If the task has already finished, the continuation still runs and ends the
            // frame; the empty operation it posts wakes an idle pump to see Continue turn false.
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });

            // Runs a nested message loop on the calling thread, so the screen keeps handling
            // messages until the task ends.
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
