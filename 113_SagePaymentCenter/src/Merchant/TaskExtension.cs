using System;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace Sage.PaymentCenter.Merchant
{
    internal static class TaskExtension
    {
        /// <summary>
        /// This needs WPF's Dispatcher and blocks the caller without freezing its message loop.
        /// </summary>
        public static void WaitWithPumping(this Task task)
        {
            if (task == null) throw new ArgumentNullException(nameof(task));

            DispatcherFrame nestedFrame = new DispatcherFrame();
            Dispatcher dispatcher = Dispatcher.CurrentDispatcher;
            // The continuation runs even if the task faults or is cancelled, so the frame always
            // exits; the empty operation it posts wakes an idle pump to see Continue turn false.
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
