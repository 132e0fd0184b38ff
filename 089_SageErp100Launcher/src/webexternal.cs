/*
 * A COM-visible host object that gives hosted content the current company and customer codes, a
 * version caption read from the registry, file existence checks, task and program launching, tab
 * title updates and creation of COM objects. Every COM object created through CreateObject or
 * CreateProvideX goes into _comObjectList and subscribes OnComDisposed, so an object that disposes
 * itself leaves the list and, if it is the cached ProvideX instance, clears that cache. The
 * ProvideX property builds its instance lazily and keeps it until that disposal or until
 * ReleaseAll, which disposes each tracked object and empties the list. ParsePayload picks text out
 * of a payload and passes it to SetTitle, which writes it to the container page's text and
 * tooltip.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Web;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.CoreWebView;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// The permission set demand requires every caller on the stack to hold full trust before
    /// members of this class can run.
    /// </summary>
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDual)]
    [ComDefaultInterface(typeof(IWebExternal))]
    [System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name = "FullTrust")]
    public sealed class WebExternal : IWebExternal
    {
        /// <summary>
        /// ProvideX expression that CreateProvideX sends through the EVALUATE call; its integer
        /// result is treated as a window handle.
        /// </summary>
        private const string CodeInject = "TBL(TCB(\"COMPILED_BITS\")=\"32\",DEC(OBJ(0,\"HANDLE\")),DEC(MID(OBJ(0), 17, 4)))";
        private const string Evaluate = "EVALUATE";
        /// <summary>
        /// Holds each COM object created here so ReleaseAll can dispose it; an entry leaves the
        /// list when its object raises OnDispose.
        /// </summary>
        private readonly List<ComObject> _comObjectList = new List<ComObject>();
        private readonly IWebTask _container;
        private readonly ILauncher _launcher;
        /// <summary>
        /// Static, so the registry caption is read once per process, when the type is first
        /// initialized, and shared by all instances.
        /// </summary>
        private static readonly string _version = GetVersion();
        /// <summary>
        /// Cached ProvideX object; null before first access, after that object is disposed, or
        /// after ReleaseAll.
        /// </summary>
        private object _providex;

        //-----------------------------------------------------------------------------
        public WebExternal(ILauncher launcher, IWebTask container)
        {
            _launcher = launcher ?? throw new ArgumentNullException(nameof(launcher));
            _container = container ?? throw new ArgumentNullException(nameof(container));
        }

        //-----------------------------------------------------------------------------
        public string Company => _launcher.CompanyCode ?? string.Empty;

        //-----------------------------------------------------------------------------
        public string CustomerNo => _launcher.CustomerId ?? string.Empty;

        //-----------------------------------------------------------------------------
        public object ProvideX
        {
            get
            {
                // If CreateProvideX failed and returned null, the cache stays null and the next
                // access tries again.
                if (_providex == null)
                {
                    _providex = CreateProvideX();
                }

                return _providex;
            }
        }

        //-----------------------------------------------------------------------------
        public string Version => _version;

        //-----------------------------------------------------------------------------
        private static string GetVersion()
        {
            var registry = new RegistryState();
            return registry.FullCaption;
        }

        //-----------------------------------------------------------------------------
        private void OnComDisposed(object sender, EventArgs args)
        {
            if (!(sender is ComObject provider))
            {
                return;
            }

            // Dropping the cache keeps the property from handing out a disposed object; the next
            // access builds a new one.
            if (_providex == provider)
            {
                _providex = null;
            }

            _comObjectList.Remove(provider);
        }

        //-----------------------------------------------------------------------------
        public bool CheckExists(string pathOrUrl)
        {
            if (string.IsNullOrWhiteSpace(pathOrUrl))
            {
                return false;
            }

            // Relative input first has its "{$" tokens resolved; if still relative it is anchored
            // to the launcher folder, so "help\a.htm" becomes Path.Combine(PathingUtils.Launcher,
            // "help\a.htm").
            if (!PathingUtils.IsRooted(pathOrUrl))
            {
                if (pathOrUrl.Contains("{$"))
                {
                    pathOrUrl = PathingUtils.ResolvePath(pathOrUrl);
                }

                if (!PathingUtils.IsRooted(pathOrUrl))
                {
                    pathOrUrl = System.IO.Path.Combine(PathingUtils.Launcher, pathOrUrl);
                }
            }

            if (pathOrUrl.StartsWith(System.Uri.UriSchemeFile, StringComparison.OrdinalIgnoreCase))
            {
                pathOrUrl = HttpUtility.UrlDecode(pathOrUrl.Substring(7));

                if (string.IsNullOrWhiteSpace(pathOrUrl))
                {
                    return false;
                }

                pathOrUrl = pathOrUrl[0] == '/'
                    ? pathOrUrl.Substring(1).Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)
                    : $@"\\{pathOrUrl.Replace(System.IO.Path.AltDirectorySeparatorChar, System.IO.Path.DirectorySeparatorChar)}";
            }

            // Only files count; a directory or a non-file URL gives false.
            return System.IO.File.Exists(pathOrUrl);
        }

        //-----------------------------------------------------------------------------
        public void LaunchTask(int taskId)
        {
            // The finally block hides the wait cursor even if posting the command throws.
            WaitCursor.Show();
            try
            {
                // The task id travels as the second message parameter of a passthrough command;
                // the task itself is not started in this method.
                Command.CommandHandler.PostInternal(new IntPtr(Command.CommandMessageParams.Passthrough), new IntPtr(taskId));
            }
            finally
            {
                WaitCursor.Hide();
            }
        }

        //-----------------------------------------------------------------------------
        public void LaunchProgram(string programName)
        {
            WaitCursor.Show();
            try
            {
                // The "open" verb with show command 5 (SW_SHOW) lets the shell pick how to start
                // the program or document.
                NativeMethods.ShellExecute(IntPtr.Zero, "open", programName, null, null, 5);
            }
            finally
            {
                WaitCursor.Hide();
            }
        }

        //-----------------------------------------------------------------------------
        public void ParsePayload(string payload)
        {
            // Collects each text between a "<B>" and its next "</B>", case-insensitively, then
            // titles with the second piece if there is one, otherwise the first. Example:
            // "<b>AR</b><b>Invoices</b>" gives "Invoices"; pieces after the second are ignored.
            if (string.IsNullOrEmpty(payload))
            {
                return;
            }

            var payloads = new List<string>(2);

            var openIndex = payload.IndexOf("<B>", StringComparison.OrdinalIgnoreCase);
            try
            {
                while (openIndex >= 0)
                {
                    // Offsets 3 and 4 skip the lengths of "<B>" and "</B>"; a "<B>" without a
                    // matching close ends the scan and keeps what was found.
                    var closeIndex = payload.IndexOf("</B>", openIndex + 3, StringComparison.OrdinalIgnoreCase);
                    if (closeIndex < 0)
                    {
                        break;
                    }

                    payloads.Add(payload.Substring(openIndex + 3, closeIndex - openIndex - 3));

                    openIndex = payload.IndexOf("<B>", closeIndex + 4, StringComparison.OrdinalIgnoreCase);
                }
            }
            catch (Exception)
            {
                // Any failure discards partial results, so no title is set.
                payloads.Clear();
            }

            if (payloads.Count < 1)
            {
                return;
            }

            if (payloads.Count > 1)
            {
                SetTitle(payloads[1]);
            }
            else
            {
                SetTitle(payloads[0]);
            }
        }

        //-----------------------------------------------------------------------------
        public void SetTitle(string titleText)
        {
            if (_container?.Page == null)
            {
                return;
            }

            _container.Page.Text = titleText;

            // A new tooltip replaces the old one on each call; this path neither scrubs ampersands
            // nor shows the address, unlike WebTask.SetTitle.
            var tip = new DevExpress.Utils.SuperToolTip();
            var args = new DevExpress.Utils.SuperToolTipSetupArgs
            {
                Title = { Text = titleText },
                Contents = { Appearance = { ForeColor = System.Drawing.Color.Gray } }
            };

            tip.Setup(args);
            _container.Page.SuperTip = tip;
        }

        //-----------------------------------------------------------------------------
        public object CreateObject(string programmaticId)
        {
            try
            {
                var provider = new ComObject(programmaticId);
                // Subscribing before tracking means a later self-disposal removes the object from
                // the list.
                provider.OnDispose += OnComDisposed;

                _comObjectList.Add(provider);

                return provider;
            }
            catch (Exception ex)
            {
                // Creation failures are logged and reported to the caller as null rather than
                // thrown.
                _launcher.Logger.Error("Error calling CreateObject() in host object", ex);
                return null;
            }
        }

        //-----------------------------------------------------------------------------
        public object CreateProvideX()
        {
            try
            {
                var provider = new ComObject("ProvideX.Script");
                provider.OnDispose += OnComDisposed;

                // Init receives the MAS90 path before any evaluation is run.
                provider.Call("Init", PathingUtils.Mas90);

                // The EVALUATE result must be a boxed int; any other type throws and the method
                // logs and returns null.
                var handle = new IntPtr((int) provider.Call(Evaluate, CodeInject));
                if (NativeMethods.IsWindow(handle))
                {
                    // Climbs GetParent to the topmost ancestor and reparents that window under the
                    // launcher window; a handle that is not a window skips this step.
                    var parent = NativeMethods.GetParent(handle);
                    while (parent != IntPtr.Zero)
                    {
                        handle = parent;
                        parent = NativeMethods.GetParent(handle);
                    }

                    if (handle != IntPtr.Zero)
                    {
                        NativeMethods.SetParent(handle, _launcher.WindowHandle);
                    }
                }

                // Tracked only after initialization and reparenting succeed. A direct call here
                // does not fill the ProvideX cache, so each call creates another tracked instance.
                _comObjectList.Add(provider);

                return provider;
            }
            catch (Exception ex)
            {
                _launcher.Logger.Error("Error calling CreateProvideX() in host object", ex);
                return null;
            }
        }

        //-----------------------------------------------------------------------------
        public void ReleaseAll()
        {
            try
            {
                foreach (var provider in _comObjectList)
                {
                    try
                    {
                        // Unsubscribing first stops OnComDisposed from removing items from the
                        // list during the foreach, which would throw on the next iteration.
                        provider.OnDispose -= OnComDisposed;
                        provider.Dispose();
                    }
                    catch (Exception ex)
                    {
                        // Per-object catch: one failed disposal is logged and the rest are still
                        // disposed.
                        _launcher.Logger.Error("Error disposing of COM objects in host object", ex);
                    }
                }
            }
            finally
            {
                // The finally block empties the list and the cache even if enumeration itself
                // throws.
                _providex = null;
                _comObjectList.Clear();
            }
        }
    }
}
