using System;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Waits for the service calls while the calling thread keeps pumping its messages.
    /// </summary>
    internal static class TaskExtension
    {
        public static void WaitWithPumping(this Task task)
        {
            if (task == null) throw new ArgumentNullException(nameof(task));

            var nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;
            // The empty operation wakes an idle pump to see Continue turn false.
            task.ContinueWith(t => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);
            // A failed call throws its own exception here, not an AggregateException.
            task.GetAwaiter().GetResult();
        }

        public static void WaitWithPumpingResult(this Task task) => task.WaitWithPumping();

        public static T WaitWithPumpingResult<T>(this Task<T> task)
        {
            task.WaitWithPumping();
            return task.Result;
        }
    }
}
