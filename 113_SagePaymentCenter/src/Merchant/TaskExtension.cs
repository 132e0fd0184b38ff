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
            // The continuation runs even if the task faults or is cancelled, so the frame always
            // exits.
            task.ContinueWith(t => nestedFrame.Continue = false);
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
