namespace Sage.Erp100.Launcher.CoreWebView
{
	using System;
	using System.Threading.Tasks;
	using System.Windows.Threading;

	/// <summary>
	/// Core Web View: Tasks Extensions
	/// </summary>
	public static class CoreWebViewTasks
	{
		/// <summary>
		/// Waits with the dispatcher pumping
		/// </summary>
		/// <param name="task">Threading task</param>
		/// <returns>Threading task</returns>
		public static Task WaitWithPumping(this Task task)
		{
			if (task == null)
			{
				throw new ArgumentNullException(nameof(task));
			}

			// Pushes a nested dispatcher loop so UI messages keep flowing while the task runs; the
			// frame ends when the task finishes, whatever its outcome.
			var nestedFrame = new DispatcherFrame();
			task.ContinueWith(t => nestedFrame.Continue = false);
			Dispatcher.PushFrame(nestedFrame);
			// The task is returned unobserved, so a fault shows up only when the caller awaits or
			// reads it.
			return task;
		}
	}
}
