namespace Sage.Erp100.Launcher.CoreWebView
{
	using System;
	using System.Windows.Forms;
	using Sage.Erp100.Native;

	/// <summary>
	/// Core Web View: Controls Extensions
	/// </summary>
	public static class CoreWebViewControls
	{
		/// <summary>
		/// Locks a window update
		/// </summary>
		/// <param name="control">Control instance</param>
		/// <param name="lockWindow">True to lock window</param>
		public static void LockWindowUpdate(this Control control, bool lockWindow)
		{
			// SendMessage needs a live handle; the call is skipped rather than forcing one to be
			// created.
			if (control.IsDisposed || !control.IsHandleCreated)
			{
				return;
			}

			const int WM_SETREDRAW = 0x0b;
			// WM_SETREDRAW with wParam 0 stops repainting and 1 resumes it, so calls must be
			// paired to avoid a frozen control.
			NativeMethods.SendMessage(control.Handle, WM_SETREDRAW, lockWindow ? IntPtr.Zero : new IntPtr(1), IntPtr.Zero);
		}

		/// <summary>
		/// Sets focus on first child control
		/// </summary>
		/// <param name="control">Control instance</param>
		public static void InnerFocus(this Control control)
		{
			if (control == null || control.IsDisposed || !control.IsHandleCreated)
			{
				return;
			}

			const uint GW_CHILD = 0x05;
			// Only the first child window gets focus; if there is none nothing happens.
			var handle = NativeMethods.GetWindow(control.Handle, GW_CHILD);
			if (handle != IntPtr.Zero)
			{
				NativeMethods.SetFocus(handle);
			}
		}

		/// <summary>
		/// Safe invoke on UI thread
		/// </summary>
		/// <param name="control">Control instance</param>
		/// <param name="action">Thread action</param>
		public static void SafeInvoke(this Control control, Action action)
		{
			if (control == null || control.IsDisposed) 
			{
				return;
			}

			// Off the UI thread the action is queued and runs later, so callers must not rely on
			// it having finished.
			if (control.InvokeRequired)
			{
				control.BeginInvoke(action);
				return;
			}

			action();
		}
	}
}
