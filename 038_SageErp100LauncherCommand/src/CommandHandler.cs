/*
 * Routes launcher actions to the embedded browser, to the shell, or to a separate external window
 * through posted WmProvidex messages. SetCommandLine first records the external window handle from
 * the arguments. Bind then stores the launcher, browser and element list, enables task posting
 * only when both windows are live, starts WatchDog and announces the launcher handle to the
 * external window. Execute dispatches an element by its type to ChangeModule, ExecutePage, a shell
 * PIDL launch or a task message. A post made through PostExternal with delay set opens a
 * suppression window of one double-click time, during which Execute and ExecuteTask refuse to post
 * tasks.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Native;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher.Command
{
    public static class CommandHandler 
    {
        #region Fields (8) 

        /// <summary>
        /// Elements searched by ChangeModule(string); set by Bind, which must run before that
        /// overload is used.
        /// </summary>
        private static IList<ILauncherElement> _moduleElements;
        private static IWebTaskManager _browser;
        private static ILauncher _launcher;
        /// <summary>
        /// Zero until SetCommandLine finds a live window handle in the arguments; IsWindow is false
        /// for zero, so the guards that check it reject calls before then.
        /// </summary>
        private static IntPtr _externalHandle = IntPtr.Zero;
        private static IntPtr _launcherHandle = IntPtr.Zero;
        /// <summary>
        /// TickCount stamp at which the current suppression window ends; Bind sets it to the bind
        /// time, so nothing is suppressed at start.
        /// </summary>
        private static long _ignoreUntil;
        /// <summary>
        /// Suppression length in milliseconds, taken from the system double-click time in Bind.
        /// </summary>
        private static long _ignoreTime;

        private static bool _nonSubscription;
        /// <summary>
        /// Set true only by Bind when both windows are live, or through the Enabled setter; while
        /// it is false, Execute and ExecuteTask post no tasks.
        /// </summary>
        private static bool _enabled;
        
        #endregion Fields 

        #region Methods (15) 

        private static bool IsDelayed()
        {
            // Environment.TickCount wraps after about 24.9 days, so the remaining time is taken as
            // a wrapping difference and must lie within the suppression window.
            int remaining = unchecked((int)_ignoreUntil - Environment.TickCount);
            // Example: with a 500 ms window armed at tick 1000, _ignoreUntil is 1500; at tick 1200
            // remaining is 300, so the call is refused, and at tick 1600 it is -100, so the call
            // passes.
            return remaining > 0 && remaining <= _ignoreTime;
        }
        
        /// <summary>
        /// Takes the first nonzero integer argument as the external window handle and sets the
        /// non-subscription flag for any -nc argument; matching ignores case because each argument
        /// is lower-cased first. Example: {"1234", "-NC"} yields handle 1234 and NonSubscription
        /// true. A handle that is not a live window is dropped, which leaves zero.
        /// </summary>
        public static void SetCommandLine(string[] arguments)
        {
            int externalHandle = 0;
            if (arguments == null || arguments.Length == 0)
                return;
            foreach (var srg in arguments.Where((string arg) => { return !String.IsNullOrEmpty(arg); }).Select((string arg) => { return arg.ToLower(); }))
            {
                // A failed TryParse resets externalHandle to 0, so a later numeric argument can
                // still be taken; once it is nonzero, further arguments skip parsing and are only
                // compared with -nc.
                if (externalHandle == 0 && int.TryParse(srg, out externalHandle))
                    continue;
                if (srg.Equals("-nc"))
                    _nonSubscription = true;
            }
            if (externalHandle == 0)
                return;
            _externalHandle = new IntPtr(externalHandle);
            if (!NativeMethods.IsWindow(_externalHandle))
                _externalHandle = IntPtr.Zero;
        }

        /// <summary>
        /// Must follow SetCommandLine, because it enables commands only when the handle recorded
        /// there is a live window. launcher and moduleElements are required. browser may be null,
        /// in which case ExecutePage goes through the shell and ExecutePages and Url elements
        /// return false. Calling it again with live windows throws from WatchDog.Run, because the
        /// watchdog is already running.
        /// </summary>
        public static void Bind(ILauncher launcher, IWebTaskManager browser, IList<ILauncherElement> moduleElements)
        {
            _launcher = launcher ?? throw new ArgumentNullException("launcher");
            _moduleElements = moduleElements ?? throw new ArgumentNullException("moduleElements");
            _launcherHandle = _launcher.WindowHandle;
            _browser = browser;
            if (!NativeMethods.IsWindow(_launcherHandle))
                return;
            if (!NativeMethods.IsWindow(_externalHandle))
                return;
            _ignoreUntil = Environment.TickCount;
            _ignoreTime = Convert.ToInt32(NativeMethods.GetDoubleClickTime());
            _enabled = true;
            WatchDog.Run(_launcherHandle, _externalHandle);
            // Sends the external window the launcher's handle, with MyHandle in wParam and the
            // handle in lParam, without arming the suppression window.
            CommandHandler.PostExternal(new IntPtr(CommandMessageParams.MyHandle), _launcherHandle, false);
        }

        /// <summary>
        /// Both Internal methods address the launcher's own window. PostInternal queues the message
        /// and returns at once, while SendInternal blocks until the launcher's UI thread has
        /// handled the message and then returns its result.
        /// </summary>
        public static bool PostInternal(IntPtr wParam, IntPtr lParam)
        {
            return NativeMethods.PostMessage(_launcherHandle, CommandMessages.WmProvidex, wParam, lParam); 
        }

        public static IntPtr SendInternal(IntPtr wParam, IntPtr lParam)
        {
            return NativeMethods.SendMessage(_launcherHandle, CommandMessages.WmProvidex, wParam, lParam);
        }

        /// <summary>
        /// Posts to the external window recorded by SetCommandLine. When delay is true, the finally
        /// block arms the suppression window even if logging or posting throws, so IsDelayed
        /// refuses task requests that arrive within one double-click time of this one.
        /// </summary>
        public static bool PostExternal(IntPtr wParam, IntPtr lParam, bool delay)
        {
            try
            {
                _launcher?.Logger.Debug(String.Format("Executing PostExternal({0}, {1}, {2})", _externalHandle, wParam, lParam));
                return NativeMethods.PostMessage(_externalHandle, CommandMessages.WmProvidex, wParam, lParam);
            }
            finally
            {
                if (delay)
                    _ignoreUntil = Environment.TickCount + _ignoreTime;
            }
        }

        /// <summary>
        /// Looks up the element whose TaskCommand equals moduleId exactly, with case mattering; an
        /// unknown id gives null, which the other overload ignores.
        /// </summary>
        public static void ChangeModule(string moduleId)
        {
            if (string.IsNullOrEmpty(moduleId))
                throw new ArgumentNullException("moduleId");
            ChangeModule(_moduleElements.FirstOrDefault((ILauncherElement e) => { return e.TaskCommand.Equals(moduleId); }));
        }

        /// <summary>
        /// Only Module elements are handled. TaskCommand must be numeric: Convert.ToInt32 throws on
        /// other text, and it runs even when the external window is gone. The switch is posted with
        /// delay, so it also blocks task requests for a moment.
        /// </summary>
        public static void ChangeModule(ILauncherElement moduleElement)
        {
            if (moduleElement == null || moduleElement.ElementType != ElementType.Module)
                return;
            int v4TaskCommand = Convert.ToInt32(moduleElement.TaskCommand);
            if (NativeMethods.IsWindow(_externalHandle))
                CommandHandler.PostExternal(new IntPtr(CommandMessageParams.SwitchModule), new IntPtr(v4TaskCommand), true);
        }

        /// <summary>
        /// Navigates the embedded browser to each page in order and returns true if at least one
        /// navigation call completed. A page that resolves to empty is skipped, and a failure on
        /// one page is logged without stopping the rest. Returns false and does nothing when the
        /// list is null or empty or no browser is bound.
        /// </summary>
        public static bool ExecutePages(IList<string> pages)
        {
            if (pages == null || pages.Count == 0 || _browser == null)
                return false;
            int count = 0;
            WaitCursor.Show();
            try
            {
                // ShowWindow command 9 is SW_RESTORE, which brings a minimized launcher back
                // before its form is raised.
                if (NativeMethods.IsIconic(_launcherHandle))
                    NativeMethods.ShowWindow(_launcherHandle, 9);
                Form launcherForm = System.Windows.Forms.Application.OpenForms["MainForm"];
                if (launcherForm != null)
                {
                    launcherForm.BringToFront();
                    NativeMethods.SetForegroundWindow(launcherForm.Handle);
                }
                foreach (string page in pages)
                {
                    string resolvedPage = PathingUtils.ResolvePath(page);
                    if (!string.IsNullOrEmpty(resolvedPage))
                    {
                        _launcher.Logger.Debug(string.Format("ExecutePage for: {0}", resolvedPage));
                        try
                        {
                            try
                            {
                                // A string that Uri rejects is retried as a raw string; the count
                                // rises only after a navigation call returns without throwing.
                                _browser.Navigate(new Uri(resolvedPage));
                                count++;
                            }
                            catch (UriFormatException)
                            {
                                _launcher.Logger.Warn(string.Format("URI formatting error, attempting URI as string: {0}", resolvedPage));
                                _browser.Navigate(resolvedPage);
                                count++;
                            }
                        }
                        catch (Exception ex)
                        {
                            _launcher.Logger.Warn("Exception in ExecutePages", ex);
                        }
                    }
                }
            }
            finally
            {
                WaitCursor.Hide();
                // The working set is trimmed on a pool thread, so the caller does not wait for it.
                // Adding -1 to zero wraps to the all-ones value, and passing that for both limits
                // asks Windows to remove as many pages as it can.
                ThreadPool.QueueUserWorkItem((Object e) =>
                {
                    UIntPtr minFlag = UIntPtr.Add(new UIntPtr(0u), -1);
                    NativeMethods.SetProcessWorkingSetSize(NativeMethods.GetCurrentProcess(), minFlag, minFlag);
                });
            }
            return count > 0;
        }

        /// <summary>
        /// Resolves page and opens it in the embedded browser, or through the shell when external
        /// is requested, when the web configuration marks the URL as external, or when no browser
        /// is bound. Returns false for an empty resolved path or for any logged failure, and hides
        /// the wait cursor on every path.
        /// </summary>
        public static bool ExecutePage(string page, bool external = false, string postData = null)
        {
            WaitCursor.Show();
            try
            {
                string url = PathingUtils.ResolvePath(page);
                if (string.IsNullOrEmpty(url))
                    return false;
                external |= _launcher.WebConfig.IsExternalLaunch(url) || _browser == null;
                _launcher.Logger.Debug(string.Format("ExecutePage for: {0}", url));
                if (!external)
                {
                    try
                    {
                        if (NativeMethods.IsIconic(_launcherHandle))
                            NativeMethods.ShowWindow(_launcherHandle, 9);
                        Form launcherForm = System.Windows.Forms.Application.OpenForms["MainForm"];
                        if (launcherForm != null)
                        {
                            launcherForm.BringToFront();
                            NativeMethods.SetForegroundWindow(launcherForm.Handle);
                        }
                        try
                        {
                            if (_launcher != null && _launcher.ToolBarMode)
                            {
                               _launcher.ExitToolBarMode();
                            }
                            _browser.Navigate(new Uri(url), postData);
                        }
                        catch (UriFormatException)
                        {
                            _launcher.Logger.Warn(string.Format("URI formatting error, attempting URI as string: {0}", url));
                            _browser.Navigate(url, postData);
                        }
                        return true;
                    }
                    catch (Exception ex)
                    {
                        _launcher.Logger.Warn("Exception in ExecutePage", ex);
                    }
                    return false;
                }
                try
                {
                    // ShellExecute uses the verb open and show command 5 (SW_SHOW); its result
                    // counts as success only when above 32, since values up to 32 are error codes.
                    return ((IntPtr)NativeMethods.ShellExecute(IntPtr.Zero, "open", url, null, null, 5)).ToInt32() > 32;
                }
                catch (Exception ex)
                {
                    _launcher.Logger.Warn("Exception in ExecutePage", ex);
                }
                return false;
            }
            finally
            {
                WaitCursor.Hide();
            }
        }

        /// <summary>
        /// Posts a bare numeric task id with CommandMessageParams.Task. It refuses id 0, a dead
        /// external window, disabled commands and an active suppression window.
        /// AllowSetForegroundWindow(-1) first lets any process, the external one included, take the
        /// foreground.
        /// </summary>
        public static bool ExecuteTask(int taskId)
        {
            if (taskId == 0)
                return false;
            if (!NativeMethods.IsWindow(_externalHandle))
                return false;
            if (!_enabled || IsDelayed())
                return false;
            NativeMethods.AllowSetForegroundWindow(-1);
            CommandHandler.PostExternal(new IntPtr(CommandMessageParams.Task), new IntPtr(taskId), true);
            return true;
        }

        /// <summary>
        /// Dispatches by element type. Headings and separators return false; modules go to
        /// ChangeModule and report true whether or not anything was posted; favorites open through
        /// ShellUtils.ExecutePidl; URLs go to ExecutePage when a browser is bound. Any other type
        /// is treated as a numeric task and posted to the external window.
        /// </summary>
        public static bool Execute(ILauncherElement taskElement, ExecuteFlags flags = ExecuteFlags.Normal)
        {
            if (taskElement == null)
                return false;
            if (taskElement.ElementType == ElementType.Heading)
                return false;
            if (taskElement.ElementType == ElementType.Separator)
                return false;
            if (taskElement.ElementType == ElementType.Module)
            {
                ChangeModule(taskElement);
                return true;
            }
            if (taskElement.ElementType == ElementType.Favorite)
            {
                WaitCursor.Show();
                try
                {
                    return ShellUtils.ExecutePidl(taskElement.TaskCommand);
                }
                finally
                {
                    WaitCursor.Hide();
                }
            }
            if (taskElement.ElementType == ElementType.Url)
            {
                if (_browser == null)
                    return false;
                WaitCursor.Show();
                try
                {
                    return ExecutePage(taskElement.TaskCommand, taskElement.LaunchExternal);
                }
                catch (Exception ex)
                {
                    _launcher.Logger.Error("Navigation exception", ex);
                    return false;
                }
                finally
                {
                    WaitCursor.Hide();
                }
            }
            if (string.IsNullOrEmpty(taskElement.TaskCommand))
                return false;
            if (!_enabled || IsDelayed())
                return false;
            int CommandMessageToSend;
            int taskId;
            // A non-numeric command, or one outside int range such as a ten-digit value above
            // 2147483647, fails TryParse and posts nothing.
            if (!int.TryParse(taskElement.TaskCommand, out taskId))
                return false;
            // A ten-character command selects the V4 variant of each message, and flags other than
            // the two company options fall to the default. Example: "0000012345" with
            // AlternateCompany posts V4TaskAltCo (156) with 12345 in lParam, while "102" with
            // Normal posts Task with 102.
            switch (flags)
            {
                case ExecuteFlags.AlternateCompany:
                    CommandMessageToSend = taskElement.TaskCommand.Length == 10 ? CommandMessageParams.V4TaskAltCo : CommandMessageParams.TaskAltCo;
                    break;
                case ExecuteFlags.AlternateCompanyChange:
                    CommandMessageToSend = taskElement.TaskCommand.Length == 10 ? CommandMessageParams.V4TaskNc : CommandMessageParams.TaskNc;
                    break;
                default:
                    CommandMessageToSend = taskElement.TaskCommand.Length == 10 ? CommandMessageParams.V4Task : CommandMessageParams.Task;
                    break;
            }
            NativeMethods.AllowSetForegroundWindow(-1);
            CommandHandler.PostExternal(new IntPtr(CommandMessageToSend), new IntPtr(taskId), true);
            return true;
        }

        #endregion Methods 
        
        #region Properties (3) 
        
        public static event EventHandler<ModuleEventArgs> OnModuleChanged;

        public static bool NonSubscription
        {
            get
            {
                return _nonSubscription;
            }
        }

        /// <summary>
        /// Setting this turns task posting in Execute and ExecuteTask on or off without starting or
        /// stopping the watchdog.
        /// </summary>
        public static bool Enabled
        {
            get
            {
                return _enabled;
            }
            set
            {
                _enabled = value;
            }
        }

        /// <summary>
        /// Checked live on each read, so it turns false once the external window is destroyed.
        /// </summary>
        public static bool IsWindowValid
        {
            get
            {
                return NativeMethods.IsWindow(_externalHandle);
            }
        }

        public static IntPtr ExternalHandle
        {
            get
            {
                return _externalHandle;
            }
        }

        #endregion Properties 
    }
}
