/*
 * Static helpers for browser tabs: choosing between the Edge and Internet Explorer task types,
 * setting tab titles and tooltips, showing a progress animation and favicons, and opening
 * addresses in the main window or the system browser. Favicons share _imageCache, which maps an
 * icon URL to an image index, with -1 meaning a download is running. Tasks that ask for a pending
 * URL wait in _delayedFavorites until the first download finishes and updates them all. Page
 * changes go through SafeInvoke, and Create checks the WebView2 runtime version once per process,
 * falling back to Internet Explorer when none is found.
 */
using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Web.WebView2.Core;
using Microsoft.Win32;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.CoreWebView;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Native;
using DefaultBoolean = DevExpress.Utils.DefaultBoolean;
using SuperToolTip = DevExpress.Utils.SuperToolTip;
using SuperToolTipSetupArgs = DevExpress.Utils.SuperToolTipSetupArgs;

namespace Sage.Erp100.Launcher
{
    public static class WebTask
    {
        /// <summary>
        /// Tasks waiting on an icon download, keyed by task; TryAdd keeps a task's first pending
        /// URL and ignores later ones.
        /// </summary>
        private static readonly ConcurrentDictionary<IWebTask, string> _delayedFavorites = new ConcurrentDictionary<IWebTask, string>();
        /// <summary>
        /// Icon URL to image-list index; -1 marks a download in progress.
        /// </summary>
        private static readonly ConcurrentDictionary<string, int> _imageCache = new ConcurrentDictionary<string, int>();
        /// <summary>
        /// Null until Create first checks; empty means no WebView2 runtime was found.
        /// </summary>
        private static string _version;

        //-----------------------------------------------------------------------------
        private static string GetDefaultBrowser()
        {
            var command = string.Empty;

            try
            {
                // Reads the per-user https ProgId and its open command; if that yields nothing,
                // falls back to the machine-wide https open command.
                using (var key = Registry.CurrentUser.OpenSubKey(@"SOFTWARE\Microsoft\Windows\Shell\Associations\UrlAssociations\https\UserChoice"))
                {
                    var progId = key?.GetValue("ProgId", string.Empty)
                        .ToString();
                    if (progId != null)
                    {
                        using (var subKey = Registry.ClassesRoot.OpenSubKey(progId + @"\shell\open\command"))
                        {
                            command = subKey?.GetValue(null, string.Empty)
                                .ToString();
                        }
                    }

                    key?.Close();
                }

                if (string.IsNullOrEmpty(command))
                {
                    using (var key = Registry.ClassesRoot.OpenSubKey(@"https\shell\open\command"))
                    {
                        command = key?.GetValue(null, string.Empty)
                            .ToString();
                    }
                }

                // Pulls the executable out of the command line: after splitting on quotes, even
                // pieces lie outside quotes and split on spaces, odd pieces stay whole. Example:
                // "\"C:\B\b.exe\" --x %1" yields "", "C:\B\b.exe", then tokens, so the first token
                // is "C:\B\b.exe".
                return !string.IsNullOrEmpty(command) 
                    ? command.Split('"').Select((e, i) => i % 2 == 0 ? e.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries) : new[] { e }).SelectMany(e => e).ToList().FirstOrDefault() 
                    : command;
            }
            catch (Exception)
            {
                // Any registry failure returns null, which LaunchExternal treats as having no
                // browser.
                return null;
            }
        }

        //-----------------------------------------------------------------------------
        private static string ScrubMnemonics(string value)
        {
            // Doubles an ampersand that is followed by another character so it shows literally
            // instead of marking a mnemonic: "A&B" becomes "A&&B". A trailing ampersand stays
            // single because no character follows it.
            if (string.IsNullOrWhiteSpace(value))
            {
                return value;
            }

            var output = new System.Text.StringBuilder();

            var last = '\0';
            foreach (var ch in value)
            {
                if (last == '&' && ch != '&')
                {
                    output.Append('&');
                }

                output.Append(ch);
                last = ch;
            }

            return output.ToString();
        }

        //-----------------------------------------------------------------------------
        private static string GetEdgeVersion(IWebTaskManager manager)
        {
            try
            {
                return CoreWebView2Environment.GetAvailableBrowserVersionString();
            }
            catch (Exception ex)
            {
                // A failure is logged and returns an empty string, which makes Create use Internet
                // Explorer.
                manager?.Launcher.Logger.Error("Failed to obtain the CoreWebView2Environment browser version.", ex);
                return string.Empty;
            }
        }

        //-----------------------------------------------------------------------------
        private static T GetForm<T>()
            where T : class
        {
            foreach (var form in Application.OpenForms)
            {
                // Exact runtime type match, so a subclass of T is not returned.
                if (form.GetType() == typeof(T))
                {
                    return form as T;
                }
            }

            return null;
        }

        //-----------------------------------------------------------------------------
        private static async Task<Bitmap> DownloadIcon(string iconUrl)
        {
            // Rooted paths are read from disk and anything else is fetched over HTTP; both are
            // scaled to a 16x16 bitmap for the tab.
            if (PathingUtils.IsRooted(iconUrl))
            {
                using (var file = new FileStream(PathingUtils.ResolveLocalAddress(iconUrl), FileMode.Open, FileAccess.Read))
                {
                    Image image = Image.FromStream(file, true);
                    return new Bitmap(image, 16, 16);
                }
            }

            using (var client = new HttpClient())
            {
                using (var stream = await client.GetStreamAsync(iconUrl))
                {
                    Image image = Image.FromStream(stream, true);
                    return new Bitmap(image, 16, 16);
                }
            }
        }

        //-----------------------------------------------------------------------------
        private static void UpdatePageImage(IWebTask task, int defaultImage)
        {
            if (task == null || task.IsDisposed)
            {
                return;
            }

            // The default is stored even during a download, so StopProgress restores it; the
            // loading image stays visible until then.
            task.DefaultImage = defaultImage;
            if (task.IsDownloading)
            {
                return;
            }

            task.Page.SafeInvoke(() =>
            {
                task.Page.Image = null;
                task.Page.ImageIndex = defaultImage;
            });
        }

        //-----------------------------------------------------------------------------
        public static void StartProgress(this IWebTask task)
        {
            task.Page.SafeInvoke(() =>
            {
                task.Page.Image = Resources.Loading;
                task.Page.StartAnimation();
            });
        }

        //-----------------------------------------------------------------------------
        public static void StopProgress(this IWebTask task)
        {
            task.Page.SafeInvoke(() =>
            {
                task.Page.StopAnimation();
                task.Page.Image = null;
                // Clearing Image lets ImageIndex show the task's current default icon.
                task.Page.ImageIndex = task.DefaultImage;
            });
        }

        //-----------------------------------------------------------------------------
        public static void SetTitle(this IWebTask task, string title)
        {
            var page = task.Page;
            title = ScrubMnemonics(title);

            page.SafeInvoke(() =>
            {
                // Reuses the page's existing tooltip when there is one.
                var tip = page.SuperTip ?? new SuperToolTip();
                var args = new SuperToolTipSetupArgs(tip)
                {
                    Title = { Text = title },
                    Contents = { Appearance = { ForeColor = Color.Gray } }
                };
                // HTML text is enabled so the href tag in the contents shows as a Copy Link link.
                tip.AllowHtmlText = DefaultBoolean.True;

                args.Contents.Text = task.IsLegacy
                    ? $"{WebUtility.UrlDecode(task.Address)}\r\n<href={WebUtility.UrlDecode(task.Address)}>Copy Link</href>\r\n\r\nHosted in: Internet Explorer"
                    : $"{WebUtility.UrlDecode(task.Address)}\r\n<href={WebUtility.UrlDecode(task.Address)}>Copy Link</href>\r\n\r\nHosted in: Edge";

                tip.Setup(args);

                page.Text = title;
                page.SuperTip = tip;
            });
        }

        //-----------------------------------------------------------------------------
        public static void SetFavoriteIcon(this IWebTask task, string iconUrl)
        {
            // Three cases: a cached index is applied at once, a pending -1 queues the task, and an
            // unseen URL is marked pending and downloaded.
            if (_imageCache.TryGetValue(iconUrl, out var index))
            {
                if (index == -1)
                {
                    _delayedFavorites.TryAdd(task, iconUrl);
                    return;
                }

                UpdatePageImage(task, index);
                return;
            }

            // Marking the URL pending before the download starts makes later callers for the same
            // URL queue instead of downloading again.
            _imageCache.TryAdd(iconUrl, -1);

            Task.Run(async () =>
            {
                try
                {
                    var image = await DownloadIcon(iconUrl);
                    task.Page.SafeInvoke(() =>
                    {
                        // A fresh GUID key gives each downloaded icon its own entry in the image
                        // list.
                        var token = Guid.NewGuid()
                            .ToString("N");

                        var iconIndex = ImageUtils.AddImage(image, token, true);
                        image.Dispose();
                        // TryUpdate succeeds only while the entry is still -1; then this task and
                        // every queued task for the URL get the icon, and queued entries are
                        // removed, including disposed tasks.
                        if (_imageCache.TryUpdate(iconUrl, iconIndex, -1))
                        {
                            UpdatePageImage(task, iconIndex);
                            foreach (var kvp in _delayedFavorites.Where(kvp => kvp.Value.Equals(iconUrl))
                                .ToList())
                            {
                                if (!kvp.Key.IsDisposed)
                                {
                                    UpdatePageImage(kvp.Key, iconIndex);
                                }

                                _delayedFavorites.TryRemove(kvp.Key, out _);
                            }
                        }
                    });
                }
                catch
                {
                    // A failed download caches the generic html icon for the URL, so later
                    // requests reuse it instead of retrying.
                    var iconIndex = ImageUtils.SmallImageIndex("html");
                    _imageCache.TryUpdate(iconUrl, iconIndex, -1);
                    UpdatePageImage(task, iconIndex);
                }
            });
        }

        //-----------------------------------------------------------------------------
        public static void LaunchInternal(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return;
            }

            // Ignored when no MainForm is open.
            var form = GetForm<MainForm>();
            form?.WebManager.Navigate(address, null, false);
        }

        //-----------------------------------------------------------------------------
        public static void LaunchExternal(string address)
        {
            var browser = GetDefaultBrowser();
            if (string.IsNullOrWhiteSpace(browser) || !File.Exists(browser))
            {
                // With no usable browser executable, the shell opens the address with its default
                // handler.
                NativeMethods.ShellExecute(IntPtr.Zero, "open", address, null, null, 5);
                return;
            }

            // new Uri throws for relative or malformed addresses; AbsoluteUri passes the browser
            // an escaped form.
            var uri = new Uri(address);
            var startInfo = new System.Diagnostics.ProcessStartInfo(browser, uri.AbsoluteUri)
            {
                UseShellExecute = false,
                WorkingDirectory = Path.GetDirectoryName(browser)
            };

            // The Process object is disposed right away; this frees only the handle and leaves the
            // browser running.
            using (var process = System.Diagnostics.Process.Start(startInfo))
            {
            }
        }

        //-----------------------------------------------------------------------------
        public static IWebTask Create(IWebTaskManager manager, bool legacyMode = false)
        {
            // Legacy mode applies when either the launcher state or the caller asks for it.
            if (manager.Launcher.State.LegacyWeb | legacyMode)
            {
                return new WebTaskIE(manager.Launcher, manager);
            }

            if (_version == null)
            {
                try
                {
                    _version = GetEdgeVersion(manager);
                }
                catch (FileNotFoundException)
                {
                    _version = string.Empty;
                }
            }

            // Any non-empty runtime version selects the Edge task; otherwise the Internet Explorer
            // task is used.
            return !string.IsNullOrEmpty(_version) ? (IWebTask) new WebTaskEdge(manager.Launcher, manager) : new WebTaskIE(manager.Launcher, manager);
        }
    }
}
