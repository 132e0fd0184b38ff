#region Namespace imports

using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Microsoft.Win32;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;

#endregion Namespace imports

namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Type for IE required
    /// </summary>
    internal class IeRequired
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="IeRequired" /> class
        /// </summary>
        /// <param name="address">The matching address</param>
        /// <param name="version">The IE required version</param>
        /// <exception cref="System.ArgumentOutOfRangeException">version</exception>
        /// <exception cref="System.ArgumentNullException">address</exception>
        public IeRequired(string address, int version)
        {
            // An empty address would match no address in the prefix test, so it is refused.
            if (string.IsNullOrEmpty(address))
            {
                throw new ArgumentNullException("address");
            }
            // Only zero is refused; a negative version is accepted.
            if (version == 0)
            {
                throw new ArgumentOutOfRangeException("version");
            }
            Address = address;
            Version = version;
        }

        /// <summary>
        /// Gets or sets the address to associate with being used in the embedded web browser control
        /// </summary>
        public string Address { get; set; }

        /// <summary>
        /// Gets or sets the IE version the defined address is to be used with
        /// </summary>
        public int Version { get; set; }
    }

    /// <summary>
    /// Class WebConfig
    /// </summary>
    /// <seealso cref="Sage.Erp100.Common.Interfaces.IWebConfig" />
    public sealed class WebConfig : IWebConfig
    {
        #region Private Fields

        private readonly int _ieVersion;
        private readonly Dictionary<string, string> _integration = new Dictionary<string, string>();
        private readonly List<IeRequired> _ieRequiredList = new List<IeRequired>();
        private readonly List<string> _externalLaunch = new List<string>();
        private readonly List<string> _blockNewWindowList = new List<string>();
        private readonly List<string> _disableHostedNewWindowList = new List<string>();
        private readonly List<string> _disablePersistenceList = new List<string>();
        private readonly List<string> _userBasedPersistenceList = new List<string>();
        private readonly List<string> _legacyWebView = new List<string>();
        private readonly List<string> _remapRedirect = new List<string>();
        private readonly string _sourceFile;
        private string _unsupportedTemplate;
        private string _unsupportedUrl;

        #endregion Private Fields

        #region Private methods

        /// <summary>
        /// Gets the installed IE version.
        /// </summary>
        /// <returns>System.Int32.</returns>
        private static int GetInstalledIeVersion()
        {
            // The version is read from svcVersion and only its major part is kept; for example
            // "11.0.9600" gives 11.
            using (var key = Registry.LocalMachine)
            {
                try
                {
                    // Opened with CreateSubKey, so the key is created if missing; any failure,
                    // such as no access, gives -1.
                    using (var subKey = key.CreateSubKey(@"Software\Microsoft\Internet Explorer", RegistryKeyPermissionCheck.ReadSubTree))
                    {
                        if (subKey == null)
                        {
                            return 0;
                        }
                        // A missing svcVersion value throws here and the catch turns it into -1.
                        var parts = subKey.GetValue("svcVersion").ToString().Split('.');
                        if (parts.Length > 0)
                        {
                            int version;
                            return int.TryParse(parts[0], out version) ? version : 0;
                        }
                    }
                }
                catch
                {
                    return -1;
                }
            }
            return 0;
        }
        /// <summary>
        /// Determines if the value starts with the specified pattern, ignoring case for the comparison
        /// </summary>
        /// <param name="pattern">The matching pattern</param>
        /// <param name="value">The value to use for comparison</param>
        /// <returns><c>true</c> if the value matches, <c>false</c> otherwise</returns>
        private static bool Matches(string pattern, string value)
        {
            // An empty pattern or value never matches, so blank entries in the lists match
            // nothing.
            if (string.IsNullOrEmpty(pattern) || string.IsNullOrEmpty(value))
            {
                return false;
            }
            // A prefix test: an entry matches every address that begins with it, for example a
            // site root matches all its pages.
            return value.StartsWith(pattern, StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Determines the parse state based upon the value as a case-insensitive match
        /// </summary>
        /// <param name="value">The value</param>
        /// <returns>WebConfigParseState</returns>
        private static WebConfigParseState ParseHeader(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return WebConfigParseState.None;
            }
            if (value.Equals(@"[LaunchExternal]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.LaunchExternal;
            }
            if (value.Equals(@"[Integration]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.Integration;
            }
            if (value.Equals(@"[RequiredIEVersion]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.RequiredIeVersion;
            }
            if (value.Equals(@"[BlockNewWindow]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.BlockNewWindow;
            }
            if (value.Equals(@"[DisableHostedNewWindow]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.DisableHostedNewWindow;
            }
            if (value.Equals(@"[DisablePersistence]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.DisablePersistence;
            }
            if (value.Equals(@"[UserBasedPersistence]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.UserBasedPersistence;
            }
            if (value.Equals(@"[LegacyWebView]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.LegacyWebView;
            }
            if (value.Equals(@"[RemapRedirect]", StringComparison.OrdinalIgnoreCase))
            {
                return WebConfigParseState.RemapRedirect;
            }
            // An unknown header gives None, so the lines under it are skipped until the next known
            // header.
            return WebConfigParseState.None;
        }

        /// <summary>
        /// Parses the value as a "integration" entry
        /// </summary>
        /// <param name="value">The value</param>
        private void ParseIntegration(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return;
            }
            var index = value.IndexOf('=');
            // Needs a key of at least one character before the first "=".
            if (index < 1)
            {
                return;
            }
            // Needs at least one character after the "="; for example "a=" is skipped and "a=b" is
            // kept.
            if (value.Length < index + 2)
            {
                return;
            }
            var key = value.Substring(0, index);
            var number = value.Remove(0, index + 1);
            // Keys are stored lower case for case-free lookup; a repeated key replaces the
            // earlier value.
            _integration[key.ToLower()] = number;
        }

        /// <summary>
        /// Parses the value as a "required version address" entry
        /// </summary>
        /// <param name="value">The value</param>
        private void ParseRequired(string value)
        {
            if (string.IsNullOrEmpty(value))
            {
                return;
            }
            var index = value.IndexOf('=');
            if (index < 1)
            {
                return;
            }
            // Same shape as an integration entry: a version before the first "=" and an address
            // after it.
            if (value.Length < index + 2)
            {
                return;
            }
            var versionString = value.Substring(0, index);
            var url = value.Remove(0, index + 1);
            int version;
            // A version that is not a number is skipped; the address may itself hold further "="
            // signs.
            if (int.TryParse(versionString, out version))
            {
                if (version == 0 || string.IsNullOrEmpty(url))
                {
                    return;
                }
                _ieRequiredList.Add(new IeRequired(url, version));
            }
        }

        /// <summary>
        /// Resolves the <paramref name="value" /> as a url
        /// </summary>
        /// <param name="value">The text to evaluate</param>
        /// <returns>System.String.</returns>
        private string ResolveUrl(string value)
        {
            // Placeholders are resolved and the text decoded, so entries match the decoded
            // addresses the lookups compare against.
            var resolved = WebUtility.UrlDecode(PathingUtils.ResolvePath(value));
            if (!PathingUtils.IsDriveBased(resolved))
            {
                return resolved;
            }
            return @"file:///" + resolved.Replace('\\', '/');
        }

        /// <summary>
        /// Loads the specified file name
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        private void Load(string fileName)
        {
            var state = WebConfigParseState.None;
            // Opened with ReadWrite sharing so the file can be read while another process has it
            // open for writing. A missing file still gets the defaults below.
            if (File.Exists(fileName))
            using (var reader = new StreamReader(new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
            {
                while (!reader.EndOfStream)
                {
                    var line = reader.ReadLine();
                    if (line == null)
                    {
                        continue;
                    }
                    line = line.Trim();
                    if (string.IsNullOrEmpty(line))
                    {
                        continue;
                    }
                    // Lines starting with ";" are comments; lines are trimmed first, so indented
                    // comments are skipped too.
                    if (line.StartsWith(";"))
                    {
                        continue;
                    }
                    // Any bracketed line changes the section, and an unknown one switches to None.
                    if (line.StartsWith("[") && line.EndsWith("]"))
                    {
                        state = ParseHeader(line);
                        continue;
                    }
                    // Lines before the first known header are ignored.
                    switch (state)
                    {
                        case WebConfigParseState.None:
                            continue;

                        case WebConfigParseState.LaunchExternal:
                            _externalLaunch.Add(ResolveUrl(line));
                            continue;

                        case WebConfigParseState.Integration:
                            ParseIntegration(line);
                            continue;

                        case WebConfigParseState.RequiredIeVersion:
                            // A Template= line sets the page shown for unsupported versions; an
                            // empty value falls back to the built-in page.
                            if (line.StartsWith("Template="))
                            {
                                _unsupportedTemplate = line.Substring("Template=".Length);
                                if (!string.IsNullOrEmpty(_unsupportedTemplate))
                                {
                                    continue;
                                }
                                _unsupportedTemplate = @"{$launcher}\html\unsupported.html";
                                continue;
                            }
                            ParseRequired(line);
                            continue;

                        case WebConfigParseState.BlockNewWindow:
                            _blockNewWindowList.Add(ResolveUrl(line));
                            continue;

                        case WebConfigParseState.DisableHostedNewWindow:
                            _disableHostedNewWindowList.Add(ResolveUrl(line));
                            continue;

                        case WebConfigParseState.DisablePersistence:
                            _disablePersistenceList.Add(ResolveUrl(line));
                            continue;

                        case WebConfigParseState.UserBasedPersistence:
                            _userBasedPersistenceList.Add(ResolveUrl(line));
                            continue;

                        case WebConfigParseState.LegacyWebView:
                            _legacyWebView.Add(ResolveUrl(line));
                            continue;

                        case WebConfigParseState.RemapRedirect:
                            _remapRedirect.Add(ResolveUrl(line));
                            continue;
                    }
                }
            }
            // The two payment addresses are added only when the file does not define them; the
            // keys are lower case to match lookups.
            if (!_integration.ContainsKey("SpsMerchant".ToLower()))
            {
                _integration["SpsMerchant".ToLower()] = @"https://www.payments.example/paymentcenter/integration/merchantapplication";
            }
            if (!_integration.ContainsKey("SpsDashboard".ToLower()))
            {
                _integration["SpsDashboard".ToLower()] = @"https://www.payments.example/paymentcenter/integration/dashboard";
            }
            // The unsupported URL is rebuilt after every load from the last template read, or the
            // default if none.
            var replacedTemplate = PathingUtils.ResolvePath(_unsupportedTemplate).Replace('\\', '/');
            _unsupportedUrl = $@"file:///{replacedTemplate}";
        }
        #endregion Private methods

        /// <summary>
        /// Initializes a new instance of the <see cref="WebConfig" /> class
        /// </summary>
        public WebConfig() : this(Path.Combine(PathingUtils.Launcher, "webconfig"))
        {
            
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WebConfig" /> class
        /// </summary>
        /// <param name="fileName">The file name.</param>
        public WebConfig(string fileName)
        {
            // The default template is set before Load so that a file without a Template line still
            // yields a URL.
            _unsupportedTemplate = @"{$launcher}\html\unsupported.html";
            // The installed version is read once; Reload does not refresh it.
            _ieVersion = GetInstalledIeVersion();
            _sourceFile = fileName;
            Load(fileName);
        }

        /// <summary>
        /// Reloads the web configuration data.
        /// </summary>
        public void Reload()
        {
            // A missing file on reload keeps the current settings instead of clearing them.
            if (string.IsNullOrWhiteSpace(_sourceFile) || File.Exists(_sourceFile) == false)
            {
                return;
            }
            _integration.Clear();
            _ieRequiredList.Clear();
            _externalLaunch.Clear();
            _blockNewWindowList.Clear();
            _disableHostedNewWindowList.Clear();
            _disablePersistenceList.Clear();
            _userBasedPersistenceList.Clear();
            _legacyWebView.Clear();
            _remapRedirect.Clear();
            // The template is not reset, so a template from an earlier load stays when the new
            // file has none.
            _unsupportedUrl = null;
            Load(_sourceFile);
        }

        /// <summary>
        /// Tests the address for version of IE
        /// </summary>
        /// <param name="address">The web address to evaluate</param>
        /// <param name="browser">Optionally, a <see cref="T:System.Windows.Forms.WebBrowser" /> control that is navigated to the unsupported page if the address is not supported</param>
        /// <returns><c>true</c> if IE can handle the address, <c>false</c> otherwise</returns>
        public bool TestIeVersion(string address, System.Windows.Forms.WebBrowser browser)
        {
            if (string.IsNullOrEmpty(address))
            {
                return true;
            }
            address = WebUtility.UrlDecode(address);
            // Only the first matching entry counts, so file order decides between overlapping
            // prefixes.
            var hit = _ieRequiredList.FirstOrDefault(item => Matches(item.Address, address));
            // A version that is unknown (0) or could not be read (-1) lets every address through.
            if (hit == null || _ieVersion <= 0 || _ieVersion >= hit.Version)
            {
                return true;
            }
            if (browser != null)
            {
                // The needed version is passed to the unsupported page as a query value, for
                // example "?ver=11".
                var url = $@"{_unsupportedUrl}?ver={hit.Version}";
                browser.Navigate(url);
            }
            return false;
        }

        /// <summary>
        /// Test the specified address to determine if popups are to be allowed
        /// </summary>
        /// <param name="address">The web address to evaluate</param>
        /// <returns><c>true</c> if popups are allowed, <c>false</c> otherwise</returns>
        public bool AllowPopups(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return false;
            }
            address = WebUtility.UrlDecode(address);
            // Despite the name, this reports whether the address is listed under
            // DisableHostedNewWindow.
            return _disableHostedNewWindowList.Any(x => Matches(x, address));
        }

        /// <summary>
        /// Determines if the specified address should block popups
        /// </summary>
        public bool BlockPopups(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return false;
            }
            address = WebUtility.UrlDecode(address);
            return _blockNewWindowList.Any(x => Matches(x, address));
        }

        /// <summary>
        /// Determines if the address is to be cached
        /// </summary>
        /// <param name="address">The address to evaluate</param>
        /// <returns><c>true</c> if the address is to be cached, <c>false</c> otherwise</returns>
        public bool ShouldCache(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return false;
            }
            // Local addresses are resolved before matching, unlike the other tests here.
            var actual = WebUtility.UrlDecode(PathingUtils.ResolveLocalAddress(address));
            // DisablePersistence is checked first; an address in user-based persistence is not
            // cached in this shared way either.
            if (_disablePersistenceList.Any(item => Matches(item, actual)))
            {
                return false;
            }
            return _userBasedPersistenceList.All(item => !Matches(item, actual));
        }

        /// <summary>
        /// Determines if the <paramref name="address" /> is to launch externally
        /// </summary>
        /// <param name="address">The address</param>
        /// <returns><c>true</c> if it launches externally, <c>false</c> otherwise</returns>
        public bool IsExternalLaunch(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return false;
            }
            address = WebUtility.UrlDecode(address);
            return _externalLaunch.Any(x => Matches(x, address));
        }

        /// <summary>
        /// Determines if the web address' persistence is user-based (local folder) or machine (common)/global
        /// </summary>
        /// <param name="address">The web address to evaluate</param>
        /// <returns><c>true</c> if user-based, <c>false</c> if global</returns>
        public bool IsUserBased(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return false;
            }
            address = WebUtility.UrlDecode(address);
            return _userBasedPersistenceList.Any(x => Matches(x, address));
        }

        /// <summary>
        /// Determines if the web address is to be displayed using the legacy WebView control
        /// </summary>
        /// <param name="address">The web address to evaluate</param>
        /// <returns><c>true</c> if legacy IE is required, <c>false</c> otherwise</returns>
        public bool IsLegacyWebView(string address)
        {
            if (string.IsNullOrEmpty(address))
            {
                return false;
            }
            address = WebUtility.UrlDecode(address);
            return _legacyWebView.Any(x => Matches(x, address));
        }

        /// <summary>
        /// Gets the integration url.
        /// </summary>
        /// <param name="key">The key.</param>
        /// <returns>System.String.</returns>
        public string IntergationUrl(string key)
        {
            if (string.IsNullOrEmpty(key))
            {
                return string.Empty;
            }
            // Lowered to match the lower-case keys stored by the parser.
            key = key.ToLower();
            return !_integration.ContainsKey(key) ? string.Empty : _integration[key];
        }

        /// <summary>
        /// Remapping or redirect
        /// </summary>
        /// <param name="address">The desired web address</param>
        /// <returns>Actual web address to use</returns>
        public string RemapRedirect(string address)
        {
            if (string.IsNullOrWhiteSpace(address))
            {
                return address;
            }
            address = WebUtility.UrlDecode(address);
            // The first matching prefix wins, in file order.
            var look = _remapRedirect.Where(x => Matches(x, address)).FirstOrDefault();
            if (look == null)
            {
                return address;
            }
            // The matched prefix is cut off and the rest returned; for example with prefix "a/x?"
            // the address "a/x?b" gives "b".
            return address.Substring(look.Length);
        }
    }
}
