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
            // Ending the frame on completion, whether success, fault or cancel, lets PushFrame
            // return.
            task.ContinueWith(_ => nestedFrame.Continue = false);
            Dispatcher.PushFrame(nestedFrame);
        }
    }
}
