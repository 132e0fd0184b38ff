/*
 * Runs a background task that watches the external process for the launcher window. Run records
 * both handles and starts Execute on the thread pool. Execute attaches the external window's
 * thread input to the launcher's, then polls every 200 ms until Cancel signals the event or the
 * external process exits. Each pass reports a change in the working-area height of the launcher's
 * screen as a DpiChanged message. It also brings forward a visible window of the external thread,
 * preferring one with an enabled Cancel button, and makes the launcher its owner if it has none.
 * If the process exits without Cancel while ExpectedClose is false, the launcher is sent WM_CLOSE.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;

using Sage.Erp100.Native;

namespace Sage.Erp100.Launcher.Command
{
    public static class WatchDog
    {
        #region Fields (5) 

        /// <summary>
        /// WM_CLOSE, posted to the launcher when the external side is gone.
        /// </summary>
        private const uint WmClose = 0x0010;

        /// <summary>
        /// Set by Cancel and reset by Run; the loop's 200 ms wait on this event also serves as the
        /// polling interval.
        /// </summary>
        private static readonly ManualResetEvent _cancelEvent = new ManualResetEvent(false);
        /// <summary>
        /// Scratch list that each thread-window enumeration refills; only the watchdog task touches
        /// it.
        /// </summary>
        private static readonly IList<IntPtr> _handles = new List<IntPtr>();
        
        private static Task _runningTask;
        private static IntPtr _launcherHandle;
        private static IntPtr _externalHandle;
        /// <summary>
        /// Process id of the external window, filled in by Execute and used to open the process
        /// handle.
        /// </summary>
        private static uint _externalId;

        /// <summary>
        /// When true, an exit of the external process does not close the launcher.
        /// </summary>
        private static bool _expectedClose;

        #endregion Fields 
        
        #region Methods (9) 

        /// <summary>
        /// GetLongPtr index -8 is GWLP_HWNDPARENT, the owner. Only a window with no owner is given
        /// the launcher as its owner and pushed to the foreground; an owned window is only restored
        /// if minimized and then activated.
        /// </summary>
        private static void ActivateWindow(IntPtr hWnd)
        {
            if (hWnd == IntPtr.Zero)
                return;
            NativeMethods.RECT lpRect = new NativeMethods.RECT(), rc = new NativeMethods.RECT();
            if (NativeMethods.GetLongPtr(hWnd, -8) == IntPtr.Zero)
            {
                if ((CommandHandler.SendInternal(new IntPtr(CommandMessageParams.IsToolbar), IntPtr.Zero) != IntPtr.Zero ? 
                    NativeMethods.GetMonitorRect(_launcherHandle, ref lpRect, false) : NativeMethods.GetWindowRect(_launcherHandle, ref lpRect)) && 
                    NativeMethods.GetWindowRect(hWnd, ref rc))
                {
                    int left = (lpRect.Right - lpRect.Left - (rc.Right - rc.Left)) / 2;
                    int top = (lpRect.Bottom - lpRect.Top - (rc.Bottom - rc.Top)) / 2;
                    if (lpRect.Top + top < 0)
                        top = 0;
                }
                NativeMethods.SetLongPtr(hWnd, -8, _launcherHandle);
                NativeMethods.SetForegroundWindow(hWnd);
            }
            if (NativeMethods.IsIconic(hWnd))
                NativeMethods.ShowWindow(hWnd, 9);
            NativeMethods.SetActiveWindow(hWnd);
        }

        /// <summary>
        /// Collects only visible windows and returns true so that enumeration continues through
        /// every window of the thread.
        /// </summary>
        private static bool EnumThreadCallback(IntPtr hWnd, IntPtr lParam)
        {
            if (NativeMethods.IsWindowVisible(hWnd))
                _handles.Add(hWnd);
            return true;
        }

        /// <summary>
        /// Activates the single visible window of the thread that has an enabled direct child
        /// button captioned "&amp;Cancel". If no window, or more than one, has such a button, it
        /// activates the thread's only visible window when there is exactly one, and otherwise does
        /// nothing. Example: two visible windows with no enabled Cancel button leave focus
        /// unchanged.
        /// </summary>
        private static void ProcessThreadWindows(uint threadId)
        {
            _handles.Clear();
            NativeMethods.EnumThreadWindows(threadId, EnumThreadCallback, IntPtr.Zero);
            if (_handles.Count == 0)
                return;
            List<IntPtr> list = _handles.Select((IntPtr handle) => { return new {
                handle = handle,
                cancel = NativeMethods.FindWindowEx(handle, IntPtr.Zero, "Button", "&Cancel")
            }; }).Where(e => e.cancel != IntPtr.Zero && NativeMethods.IsWindowEnabled(e.cancel)).Select(e => e.handle).ToList();
            if (list.Count != 1)
            {
                if (_handles.Count == 1)
                    ActivateWindow(_handles.FirstOrDefault());
            }
            else
                ActivateWindow(list.FirstOrDefault());
        }

        private static void Execute()
        {
            // Baseline for detecting a change in the working-area height of the launcher's screen.
            int windowsHeight = System.Windows.Forms.Screen.FromHandle(_launcherHandle).WorkingArea.Height;

            uint dispatchThreadId = NativeMethods.GetWindowThreadProcessId(_launcherHandle, out _);
            uint workerThreadId = NativeMethods.GetWindowThreadProcessId(_externalHandle, out _externalId);
            // Attaching input lets the activation calls in ActivateWindow act on the external
            // thread's windows from this task.
            NativeMethods.AttachThreadInput(workerThreadId, dispatchThreadId, true);
            try
            {
                // A zero thread id means the external window no longer exists, so the launcher is
                // closed without starting the loop.
                if (workerThreadId == 0)
                {
                    NativeMethods.PostMessage(_launcherHandle, WmClose, IntPtr.Zero, IntPtr.Zero);
                    return;
                }
                using (Process external = System.Diagnostics.Process.GetProcessById((int)_externalId))
                {
                    // WaitOne returns true only once Cancel has set the event; otherwise it times
                    // out after 200 ms and the loop makes one more pass.
                    while (!_cancelEvent.WaitOne(200))
                    {
                        int win = System.Windows.Forms.Screen.FromHandle(_launcherHandle).WorkingArea.Height;
                        if(windowsHeight != win)
                        {
                            windowsHeight = win;
                            // The new height goes in lParam with DpiChanged in wParam, and the
                            // baseline is updated so each change is reported once.
                            NativeMethods.PostMessage(_launcherHandle, CommandMessages.WmProvidex, new IntPtr(CommandMessageParams.DpiChanged), new IntPtr(windowsHeight));
                        }
                        // WaitForExit(0) checks without blocking; an exit ends the loop before the
                        // thread's windows are scanned again.
                        if (external.WaitForExit(0))
                            break;
                        ProcessThreadWindows(workerThreadId);
                    }
                }
                // After a cancel the launcher is left open; only a process exit can lead to the
                // WM_CLOSE below.
                if (_cancelEvent.WaitOne(0))
                    return;
                if (!_expectedClose)
                    NativeMethods.PostMessage(_launcherHandle, WmClose, IntPtr.Zero, IntPtr.Zero);
            }
            finally
            {
                // Clearing the task on every exit path lets Run start a new watchdog later.
                _runningTask = null;
            }
        }
        
        /// <summary>
        /// Requires both handles to be live windows and no watchdog already running, and throws
        /// otherwise. Resetting the event before starting keeps an earlier Cancel from stopping the
        /// new task at once.
        /// </summary>
        public static void Run(IntPtr launcherHandle, IntPtr externalHandle)
        {
            if (!NativeMethods.IsWindow(launcherHandle))
                throw new ArgumentOutOfRangeException("launcherHandle");
            if (!NativeMethods.IsWindow(externalHandle))
                throw new ArgumentOutOfRangeException("externalHandle");
            if (_runningTask != null)
                throw new System.ApplicationException("Watchdog thread is already running.");
            _launcherHandle = launcherHandle;
            _externalHandle = externalHandle;
            _cancelEvent.Reset();
            _runningTask = Task.Run(() => Execute());
        }

        /// <summary>
        /// Sets the event first, so a running loop ends at its next wait; when no task is running,
        /// only the event is set. Wait blocks until Execute returns, and an exception from the task
        /// surfaces here as AggregateException while the task field is still cleared.
        /// </summary>
        public static void Cancel()
        {
            _cancelEvent.Set();
            if (_runningTask == null)
                return;
            try
            {
                _runningTask.Wait();
            }
            finally
            {
                _runningTask = null;
            }
        }

        #endregion Methods 
        
        #region Properties (2) 
        
        /// <summary>
        /// True from Run until Execute or Cancel clears the task.
        /// </summary>
        public static bool IsRunning
        {
            get
            {
                return _runningTask != null;
            }
        }

        /// <summary>
        /// Read by Execute once the external process has exited, to decide whether to close the
        /// launcher.
        /// </summary>
        public static bool ExpectedClose
        {
            get
            {
                return _expectedClose;
            }
            set
            {
                _expectedClose = value;
            }
        }

        #endregion Properties 
    }
}
