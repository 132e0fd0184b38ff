/*
 * Runs the interactive and refresh-token sign-in flows against the payment service's OAuth
 * endpoints. Authorize with a stored refresh token decrypts it and posts a refresh grant. On any
 * failure, or when only a merchant id is given, it opens LoginForm, which reads the access code
 * from the redirect, and then posts an authorization-code grant. Both grants go through GetTokens,
 * which signs the form body with HMAC-SHA512 keyed by the client secret and waits on the request
 * while pumping messages. GetTokens returns the new refresh token encrypted with a key derived
 * from the same secret. The static size and color settings are shared by every instance and read
 * by LoginForm.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Cryptography;
using System.Text;
using System.Threading.Tasks;
using System.Web;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;
using Microsoft.Win32;
using Newtonsoft.Json;
using Sage.PaymentCenter.OAuth.Interfaces;

namespace Sage.PaymentCenter.OAuth
{
    public class Client : IClient
    {
        /// <summary>
        /// Set once per process by Initialize, even when that setup throws, so later constructors
        /// skip it.
        /// </summary>
        private static bool _initialized;
        /// <summary>
        /// These three are static, so a change through ThemeColor, Width or Height affects every
        /// later LoginForm, whichever Client opens it.
        /// </summary>
        private static Color _themeColor = Constants.ClientColor;
        private static int _width = Constants.ClientWidth;
        private static int _height = Constants.ClientHeight;

        private readonly string _clientId;
        private readonly string _clientSecret;
        private readonly string _redirectUri;

        /// <summary>
        /// Set from LoginForm after a successful dialog and passed straight to GetTokensFromCode.
        /// </summary>
        private string _accessCode;
        /// <summary>
        /// Stored by Authorize before the login form opens, because the form's load handler builds
        /// its URL through GetAuthorizationUrl, which reads this field.
        /// </summary>
        private string _merchantId;

        /// <summary>
        /// Returns the base64 HMAC-SHA512 of the ASCII content keyed by the ASCII client secret;
        /// the server must compute the same value from the same signature string, so any change to
        /// the string layout in GetTokens breaks authentication.
        /// </summary>
        private string CalculateAuthorization(string content)
        {
            if (string.IsNullOrEmpty(content))
            {
                throw new ArgumentNullException("content");
            }
            using (var hmac = new HMACSHA512(Encoding.ASCII.GetBytes(_clientSecret)))
            {
                return Convert.ToBase64String(hmac.ComputeHash(Encoding.ASCII.GetBytes(content)));
            }
        }

        /// <summary>
        /// Reverses Encrypt: the same secret and the stored salt feed the same 1000-round key
        /// derivation, so key and IV match, and the plaintext is read back as ASCII. A wrong salt
        /// or altered ciphertext typically fails padding removal and throws, which Authorize turns
        /// into a fresh login.
        /// </summary>
        private string Decrypt(EncryptedReponse value)
        {
            if (value == null)
            {
                throw new ArgumentNullException("value");
            }
            if (string.IsNullOrEmpty(value.Salt))
            {
                throw new ArgumentNullException("value");
            }
            if (string.IsNullOrEmpty(value.Value))
            {
                throw new ArgumentNullException("value");
            }
            var bytes = Convert.FromBase64String(value.Value);
            using (var rijndael = new RijndaelManaged {KeySize = 256, BlockSize = 128})
            {
                // One derivation stream yields both values in order: the first 32 bytes (256/8)
                // become the key and the next 16 bytes (128/8) the IV, so the two GetBytes calls
                // must stay in this order here and in Encrypt.
                var key = new Rfc2898DeriveBytes(Encoding.ASCII.GetBytes(_clientSecret), Encoding.ASCII.GetBytes(value.Salt), 1000);
                rijndael.Key = key.GetBytes(rijndael.KeySize/8);
                rijndael.IV = key.GetBytes(rijndael.BlockSize/8);
                rijndael.Mode = CipherMode.CBC;
                var stream = new MemoryStream();
                try
                {
                    using (var crypto = new CryptoStream(stream, rijndael.CreateDecryptor(), CryptoStreamMode.Write))
                    {
                        // Ownership of the memory stream passes to the CryptoStream, which
                        // disposes it; clearing stream keeps the finally from disposing it again,
                        // leaving it to the finally only if the CryptoStream constructor throws.
                        var result = stream;
                        stream = null;

                        crypto.Write(bytes, 0, bytes.Length);
                        crypto.FlushFinalBlock();

                        // ToArray runs before the using block disposes the streams, after
                        // FlushFinalBlock has processed the last block.
                        return Encoding.ASCII.GetString(result.ToArray());
                    }
                }
                finally
                {
                    if (stream != null)
                    {
                        stream.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Uses a fresh salt on each call, so encrypting the same token twice gives different
        /// ciphertexts; the caller must keep the returned Salt alongside Value to decrypt later.
        /// </summary>
        private EncryptedReponse Encrypt(string data)
        {
            if (string.IsNullOrEmpty(data))
            {
                throw new ArgumentNullException("data");
            }
            var bytes = Encoding.ASCII.GetBytes(data);
            // Format "N" gives 32 hex digits with no dashes, used as the salt bytes.
            var salt = Guid.NewGuid().ToString("N");
            using (var rijndael = new RijndaelManaged {KeySize = 256, BlockSize = 128})
            {
                var key = new Rfc2898DeriveBytes(Encoding.ASCII.GetBytes(_clientSecret), Encoding.ASCII.GetBytes(salt), 1000);
                rijndael.Key = key.GetBytes(rijndael.KeySize/8);
                rijndael.IV = key.GetBytes(rijndael.BlockSize/8);
                rijndael.Mode = CipherMode.CBC;
                var stream = new MemoryStream();
                try
                {
                    using (var crypto = new CryptoStream(stream, rijndael.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        var result = stream;
                        stream = null;

                        crypto.Write(bytes, 0, bytes.Length);
                        crypto.FlushFinalBlock();
                        return new EncryptedReponse {Salt = salt, Value = Convert.ToBase64String(result.ToArray())};
                    }
                }
                finally
                {
                    if (stream != null)
                    {
                        stream.Dispose();
                    }
                }
            }
        }

        private AuthorizeResult GetTokens(string content)
        {
            if (string.IsNullOrEmpty(content))
            {
                throw new ArgumentNullException("content");
            }
            var nonce = Guid.NewGuid().ToString("N");
            // The signed string is the verb, the full tokens URL, the nonce and the body joined
            // with no separators; the request itself goes to BaseUrl plus TokensPath, so TokensUrl
            // must equal those two joined.
            var signature = string.Format("{0}{1}{2}{3}", Constants.PostVerb, Constants.TokensUrl, nonce, content);
            var authorization = CalculateAuthorization(signature);
            // The request runs on a thread-pool thread and the caller waits with WaitWithPumping,
            // so the calling UI thread keeps processing messages instead of blocking; a
            // non-success status becomes an HttpRequestException inside the task.
            var task = Task.Run(async () =>
                                {
                                    using (var client = new HttpClient())
                                    {
                                        client.BaseAddress = new Uri(Constants.BaseUrl);
                                        client.DefaultRequestHeaders.Clear();
                                        client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue(Constants.HmacHeader, authorization);
                                        client.DefaultRequestHeaders.Add(Constants.NonceHeader, nonce);
                                        var request = new HttpRequestMessage(HttpMethod.Post, Constants.TokensPath) {Content = new StringContent(content, Encoding.UTF8, Constants.FormMediaType)};
                                        using (var response = await client.SendAsync(request))
                                        {
                                            if (!response.IsSuccessStatusCode)
                                            {
                                                throw new HttpRequestException(response.ReasonPhrase);
                                            }
                                            return JsonConvert.DeserializeObject<TokenResponse>(await response.Content.ReadAsStringAsync());
                                        }
                                    }
                                });
            task.WaitWithPumping();
            // A faulted task rethrows its AggregateException here, wrapping the HTTP or JSON
            // error.
            if (task.IsFaulted)
            {
                throw task.Exception ?? new AggregateException("Unknown exception raised during GetTokensRequest.");
            }
            // The access token is returned as received; the refresh token is encrypted so the
            // caller can store it and later hand back Value and Salt to Authorize.
            var refreshToken = Encrypt(task.Result.RefreshToken);
            return new AuthorizeResult {AccessToken = task.Result.AccessToken, RefreshToken = refreshToken.Value, RefreshTokenKey = refreshToken.Salt};
        }

        /// <summary>
        /// Builds "grant_type=refresh_token&amp;refresh_token=…&amp;client_id=…" with each value
        /// URL-encoded.
        /// </summary>
        private AuthorizeResult GetTokensFromRefresh(string refreshToken)
        {
            var content = new StringBuilder();
            content.Append(string.Format("{0}={1}", Constants.GrantTypeKey, HttpUtility.UrlEncode(Constants.GrantRefreshValue)));
            content.Append(string.Format("&{0}={1}", Constants.RefreshTokenKey, HttpUtility.UrlEncode(refreshToken)));
            content.Append(string.Format("&{0}={1}", Constants.ClientIdKey, HttpUtility.UrlEncode(_clientId)));
            return GetTokens(content.ToString());
        }

        /// <summary>
        /// Builds the authorization-code grant from grant_type, code, redirect_uri and client_id,
        /// each value URL-encoded; redirect_uri is the same value sent in GetAuthorizationUrl.
        /// </summary>
        private AuthorizeResult GetTokensFromCode(string accessCode)
        {
            var content = new StringBuilder();
            content.Append(string.Format("{0}={1}", Constants.GrantTypeKey, HttpUtility.UrlEncode(Constants.GrantAuthorizationValue)));
            content.Append(string.Format("&{0}={1}", Constants.CodeValue, HttpUtility.UrlEncode(accessCode)));
            content.Append(string.Format("&{0}={1}", Constants.RedirectUriKey, HttpUtility.UrlEncode(_redirectUri)));
            content.Append(string.Format("&{0}={1}", Constants.ClientIdKey, HttpUtility.UrlEncode(_clientId)));
            return GetTokens(content.ToString());
        }

        /// <summary>
        /// Turns on visual styles and, under the current user's registry, sets the emulation value
        /// named after this executable's file name. If the existing value is 9000 or more it is
        /// kept; otherwise, e.g. a missing value read as 0, it becomes 11000.
        /// </summary>
        private static void Initialize()
        {
            if (_initialized)
            {
                return;
            }
            try
            {
                Application.EnableVisualStyles();
                Application.VisualStyleState = VisualStyleState.ClientAndNonClientAreasEnabled;
                var program = Path.GetFileName(Process.GetCurrentProcess().MainModule.FileName);
                using (var baseKey = Registry.CurrentUser)
                {
                    using (var browserKey = baseKey.CreateSubKey(Constants.EmulationKey, RegistryKeyPermissionCheck.ReadWriteSubTree))
                    {
                        if (browserKey == null)
                        {
                            return;
                        }
                        // GetValue returns the default 0 when no value exists for this program;
                        // the cast assumes any stored value is a DWORD.
                        var value = (int) browserKey.GetValue(program, 0);
                        if (value >= 9000)
                        {
                            return;
                        }
                        value = 11000;
                        browserKey.SetValue(program, value, RegistryValueKind.DWord);
                    }
                }
            }
            finally
            {
                // In finally so a registry failure still marks setup done, and its exception
                // reaches the constructor caller only once.
                _initialized = true;
            }
        }

        /// <summary>
        /// Empty or null arguments throw before Initialize runs, so the one-time process setup
        /// happens on the first valid construction.
        /// </summary>
        public Client(string clientId, string clientSecret, string redirectUri)
        {
            if (string.IsNullOrEmpty(clientId))
            {
                throw new ArgumentNullException("clientId");
            }
            if (string.IsNullOrEmpty(clientSecret))
            {
                throw new ArgumentNullException("clientSecret");
            }
            if (string.IsNullOrEmpty(redirectUri))
            {
                throw new ArgumentNullException("redirectUri");
            }
            Initialize();
            _clientId = clientId;
            _clientSecret = clientSecret;
            _redirectUri = redirectUri;
        }

        /// <summary>
        /// Tries a silent refresh with the stored encrypted token; any exception from decryption,
        /// the request or parsing falls back to the interactive overload, so the caller may still
        /// see the login form.
        /// </summary>
        public IAuthorizeResult Authorize(string merchantId, string refreshToken, string refreshKey)
        {
            if (string.IsNullOrEmpty(merchantId))
            {
                throw new ArgumentNullException("merchantId");
            }
            if (string.IsNullOrEmpty(refreshToken))
            {
                throw new ArgumentNullException("refreshToken");
            }
            if (string.IsNullOrEmpty(refreshKey))
            {
                throw new ArgumentNullException("refreshKey");
            }
            try
            {
                // refreshKey is the salt that an earlier result returned as RefreshTokenKey, and
                // refreshToken its encrypted Value.
                return GetTokensFromRefresh(Decrypt(new EncryptedReponse {Salt = refreshKey, Value = refreshToken}));
            }
            catch (Exception)
            {
                return Authorize(merchantId);
            }
        }

        public IAuthorizeResult Authorize(string merchantId)
        {
            if (string.IsNullOrEmpty(merchantId))
            {
                throw new ArgumentNullException("merchantId");
            }
            _merchantId = merchantId;
            try
            {
                using (var login = new LoginForm(this))
                {
                    // Cancel covers both the close button and form errors; the form's stored
                    // exception, such as an HTTP navigation error, is rethrown in place of a plain
                    // cancellation.
                    if ((login.ShowDialog() == DialogResult.Cancel) || string.IsNullOrEmpty(login.AccessCode))
                    {
                        if (login.Exception != null)
                        {
                            throw login.Exception;
                        }
                        throw new OperationCanceledException();
                    }
                    _accessCode = login.AccessCode;
                }
                return GetTokensFromCode(_accessCode);
            }
            finally
            {
                // The login form and its navigation raise the wait cursor several times; HideFinal
                // clears the count in one step whether the flow succeeded or threw.
                WaitState.HideFinal();
            }
        }

        /// <summary>
        /// Builds
        /// AuthorizeUrl?client_id=abc&amp;response_type=code&amp;redirect_uri=…&amp;scope=paymentcenter-dashboard&amp;state=login&amp;m_id=123.
        /// Before any Authorize call _merchantId is null and the m_id value comes out empty.
        /// </summary>
        public string GetAuthorizationUrl()
        {
            var content = new StringBuilder();
            content.Append(string.Format("{0}={1}", Constants.ClientIdKey, HttpUtility.UrlEncode(_clientId)));
            content.Append(string.Format("&{0}={1}", Constants.ResponseTypeKey, HttpUtility.UrlEncode(Constants.CodeValue)));
            content.Append(string.Format("&{0}={1}", Constants.RedirectUriKey, HttpUtility.UrlEncode(_redirectUri)));
            content.Append(string.Format("&{0}={1}", Constants.ScopeKey, HttpUtility.UrlEncode(Constants.ScopeValue)));
            content.Append(string.Format("&{0}={1}", Constants.StateKey, HttpUtility.UrlEncode(Constants.StateValue)));
            content.Append(string.Format("&{0}={1}", Constants.MerchantIdKey, HttpUtility.UrlEncode(_merchantId)));
            return string.Format("{0}?{1}", Constants.AuthorizeUrl, content);
        }

        /// <summary>
        /// Restores the shared theme color and window size to the Constants values.
        /// </summary>
        public static void SetDefaults()
        {
            _themeColor = Constants.ClientColor;
            _width = Constants.ClientWidth;
            _height = Constants.ClientHeight;
        }

        public static Color ThemeColor
        {
            get { return _themeColor; }
            set { _themeColor = value; }
        }

        public string RedirectUrl
        {
            get { return _redirectUri; }
        }

        public static int Width
        {
            get { return _width; }
            set { _width = value; }
        }

        public static int Height
        {
            get { return _height; }
            set { _height = value; }
        }
    }
}
