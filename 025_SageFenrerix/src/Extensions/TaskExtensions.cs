/*
 * Blocks the calling thread until a task finishes while running a nested WPF dispatcher loop, so
 * that thread's queued messages keep being handled. Both overloads work the same way: a
 * continuation ends the frame, PushFrame returns, and the same task comes back.
 */
namespace Sage.Fenrerix.Extensions
{
    using System;
    using System.Threading.Tasks;
    using System.Windows.Threading;

    /// <summary>
    /// Task utilities.
    /// </summary>
    public static class TaskExtensions
    {
        /// <summary>
        /// Allows a <see cref="Task">.Wait</see> methods to pump messages.
        /// </summary>
        /// <param name="task"></param>
        /// <returns></returns>
        public static Task WaitWithPumping(this Task task)
        {
            if (task == null)
            {
                throw new ArgumentNullException("task");
            }

            var nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;
            // The continuation clears Continue and then posts an empty Send-priority item, because
            // the loop rechecks Continue only after handling a message and could otherwise stay
            // waiting.
            task.ContinueWith(_ => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);

            return task;
        }

        /// <summary>
        /// Use the following call to pump.
        /// </summary>
        /// <typeparam name="TResult"></typeparam>
        /// <param name="task"></param>
        /// <returns></returns>
        public static Task<TResult> WaitWithPumping<TResult>(this Task<TResult> task)
        {
            if (task == null)
            {
                throw new ArgumentNullException("task");
            }

            var nestedFrame = new DispatcherFrame();

            var dispatcher = Dispatcher.CurrentDispatcher;
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            // The task is complete here, so reading Result does not block.
            Dispatcher.PushFrame(nestedFrame);

            return task;
        }
    }
}
