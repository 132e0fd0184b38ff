using System;
using System.Threading.Tasks;
using System.Windows.Threading;

namespace Sage.Ntp.Time
{
    static class TaskExtension
    {
        public static void WaitWithPumping(this Task task)
        {
            if (task == null) throw new ArgumentNullException("task");
            var nestedFrame = new DispatcherFrame();
            var dispatcher = Dispatcher.CurrentDispatcher;
            // Ending the frame on completion, whether success, fault or cancel, lets PushFrame
            // return; the empty operation posted wakes an idle pump to see the change.
            task.ContinueWith(_ => { nestedFrame.Continue = false; dispatcher.BeginInvoke(DispatcherPriority.Send, new Action(() => { })); });
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
