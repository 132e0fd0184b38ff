using Newtonsoft.Json;
using Sage.Fenrerix.Common;
using Sage.Fenrerix.Extensions;
using Sage.Fenrerix.Interfaces;
using System;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace Sage.Fenrerix
{
    /// <summary>
    /// Client holds one HttpClient for every call and signs each request with the developer id,
    /// user id and user api key; it must be disposed to release that HttpClient.
    /// </summary>
    public class Client : IClient
    {
        #region ctor
        /// <summary>
        /// Both credentials must be non-blank or the constructor throws before any network object
        /// is created.
        /// </summary>
        public Client(string userId, string userApiKey)
        {
            // initialize network settings for the application, aka provide some latitude to weak code.
            ServicePointManager.DefaultConnectionLimit = Environment.ProcessorCount * 4;
            // This setting is process-wide, so every other HTTP caller in the same process is
            // limited to TLS 1.2 and 1.3 from here on.
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12 | SecurityProtocolType.Tls13;

            // validate our incoming credentials
            if (string.IsNullOrWhiteSpace(userId))
                throw new ArgumentNullException(nameof(userId));
            UserId = userId;

            // store the user api key
            if (string.IsNullOrWhiteSpace(userApiKey))
                throw new ArgumentNullException(nameof(userApiKey));
            UserApiKey = userApiKey;

            // store the configured environment
            var settings = new Settings();
            // The environment defaults to production when the setting is absent, and it picks both
            // the base url and where the developer id comes from.
            var environment = settings.ReadValue(nameof(Environment), Environments.Production);
            BaseUrl = Constants.ApiBaseUrl(environment);
            // Production always takes the developer id from Constants; any other environment reads
            // it from settings, where an absent value becomes an empty string and fails the check
            // below.
            DeveloperId = environment == Environments.Production ? Constants.DeveloperId(environment) : settings.ReadValue(nameof(DeveloperId), string.Empty);

            if (string.IsNullOrWhiteSpace(DeveloperId))
                throw new ApplicationException("The Fenrerix developer id is required.");

            // create a single http client instance to use for all communication
            _httpClient = new HttpClient();
        }
        #endregion

        #region data members
        private HttpClient _httpClient;
        private bool _disposed;
        #endregion

        #region helper methods
        /// <summary>
        /// Only paths that begin with one of Routes.ValidPaths pass, compared without case;
        /// anything else throws with the parameter name as the message.
        /// </summary>
        private static void ValidatePath(string path)
        {
            if (string.IsNullOrWhiteSpace(path))
                throw new ArgumentNullException(nameof(path));

            foreach (var p in Routes.ValidPaths)
                if (path.StartsWith(p, StringComparison.OrdinalIgnoreCase))
                    return;

            throw new ArgumentException(nameof(path));
        }

        /// <summary>
        /// On failure the response body, when it is not blank, becomes the exception message with
        /// the status code in front, so the server's own explanation is not lost.
        /// </summary>
        private static void CheckResponse(HttpResponseMessage response)
        {
            if (response == null)
                throw new ArgumentNullException(nameof(response));

            // if the response indicates a successful completion, do not inspect the result because it is uneccessary overhead for a common path
            if (response.IsSuccessStatusCode)
                return;

            // the response message did not indicate a successful completion of the request, but the response contains cargo, indicating that the server did answer back
            if (response.Content != null)
            {
                // examine the response
                var body = response.Content.ReadAsStringAsync().Result;

                // if there is anything in the response worth looking deeper into, pass it up to ensure success status codes
                // embed the status message in the exception to make sure it is logged by any error handler around.  the jury
                // is still out on HttpClient's exception handling.  by all appearances, it eats the specific status code and
                // fails at providing detail as to the nature of the problem.
                if (!string.IsNullOrWhiteSpace(body))
                    throw new HttpRequestException($"({response.StatusCode}) {body}");
            }

            // the response did not contain any cargo to explain any problems, pop the default exception
            response.EnsureSuccessStatusCode();
        }

        /// <summary>
        /// A relative address is resolved against BaseUrl; an absolute one must already begin with
        /// BaseUrl, so paging links from the server are accepted only while they point at the same
        /// host.
        /// </summary>
        private Uri GetQualifiedUri(string address)
        {
            if (string.IsNullOrWhiteSpace(address))
                throw new ArgumentNullException(nameof(address));

            Uri uri;

            // a full url was passed, but make sure it is a valid destination
            if (address.StartsWith(Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase))
            {
                // Any address starting with "http" lands here, which covers https as well, since
                // the check is a plain prefix match.
                if (!address.StartsWith(BaseUrl, StringComparison.OrdinalIgnoreCase))
                    throw new ArgumentException("Invalid destination specified.");

                uri = new Uri(address);
            }
            // compose the url as configured
            else
                uri = new Uri(new Uri(BaseUrl), address);

            // provide some course correction that will grab the user out of not being able to make any sense out of odd exceptions
            ValidatePath(uri.AbsolutePath);

            return uri;
        }
        #endregion

        #region IClient
        public string BaseUrl { get; private set; }

        public string DeveloperId { get; private set; }

        /// <summary>
        /// Timeout is in whole seconds; reading converts and rounds, so a value set from elsewhere
        /// at 2.5 seconds reads back as 2.
        /// </summary>
        public int Timeout
        {
            get { return Convert.ToInt32(_httpClient.Timeout.TotalSeconds); }
            set { _httpClient.Timeout = TimeSpan.FromSeconds(Convert.ToDouble(value)); }
        }

        public string UserApiKey { get; set; }

        public string UserId { get; set; }

        /// <summary>
        /// Every call goes through here, so an empty UserId or UserApiKey set after construction
        /// fails at request time rather than being sent.
        /// </summary>
        public void AuthenticateRequest(HttpRequestMessage request)
        {
            // attach the necessary headers to the request to secure the transaction as coming from a Fenrerix developer for a specific user
            if (request == null)
                throw new ArgumentNullException(nameof(request));
            if (string.IsNullOrWhiteSpace(UserId))
                throw new ArgumentNullException(nameof(UserId));
            if (string.IsNullOrWhiteSpace(UserApiKey))
                throw new ArgumentNullException(nameof(UserApiKey));

            // Headers.Add appends, so a request passed in twice would carry each header twice.
            request.Headers.Add("developer-id", DeveloperId);
            request.Headers.Add("user-id", UserId);
            request.Headers.Add("user-api-key", UserApiKey);
        }

        /// <summary>
        /// Runs once only; _disposed is set even if HttpClient.Dispose throws, so a second call
        /// returns early.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposing || _disposed)
                return;

            // dispose of managed resources
            try
            {
                if (_httpClient == null)
                    return;

                try
                {
                    // the http client spawns connection pools, which is how it is optimized to be highly efficient
                    _httpClient.Dispose();
                }
                finally
                {
                    _httpClient = null;
                }
            }
            finally
            {
                _disposed = true;
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public int PreflightCheck()
        {
            try
            {
                // The users/me route is used because it succeeds only when the developer and user
                // credentials are both accepted.
                var uri = GetQualifiedUri("/v2/users/me");

                // make a request to the server by asking for the authenticating user's record
                using (var request = new HttpRequestMessage(HttpMethod.Get, uri))
                {
                    // an http request is explicitly sent to avoid overhead and other unanticipated side effects from rate limiting filters
                    AuthenticateRequest(request);

                    // The ten second limit is fixed here and is separate from the Timeout
                    // property; the synchronous wait wraps failures so the cause is read from
                    // InnerException below.
                    using (var timeout = new CancellationTokenSource(10000))
                        using (var response = _httpClient.SendAsync(request, timeout.Token).WaitWithPumping().Result)
                            return (int)response.StatusCode;
                }
            }
            catch (Exception ex)
            {
                // in the case of a cancellation throw the timeout code, because the CancellationTokenSource is disposed when when this method exits
                if (ex.InnerException is TaskCanceledException)
                    return 408;

                // transport failure indicates a dns, or certificate, or ssl problem between this host and the configured API endpoint
                if (ex.InnerException is HttpRequestException)
                    return 500;

                // anything else is not readily identifiable as an issue pegged to this end
                return 503;
            }
        }

        /// <summary>
        /// Sends a request with no body and no parsed result; only success or the exception from
        /// CheckResponse comes back.
        /// </summary>
        public async Task SendAsync(string address, HttpMethod httpMethod)
        {
            // validate request building blocks
            if (string.IsNullOrWhiteSpace(address))
                throw new ArgumentNullException(nameof(address));
            if (httpMethod == null)
                throw new ArgumentNullException(nameof(httpMethod));

            // initialize an http request
            using (var request = new HttpRequestMessage(httpMethod, GetQualifiedUri(address)))
            {
                // an http request is explicitly sent to avoid overhead and other unanticipated side effects from rate limiting filters
                AuthenticateRequest(request);

                // ensure that some server answered back, simply asking isn't good enough because it doesn't say much about how well the server is handling credentials or routes for that matter
                using (var response = await _httpClient.SendAsync(request))
                    CheckResponse(response);
            }
        }

        /// <summary>
        /// A TOut of string returns the raw body; any other type is read as JSON, and an empty body
        /// gives null.
        /// </summary>
        public async Task<TOut> SendAsync<TOut>(string address, HttpMethod httpMethod)
            where TOut : class
        {
            // validate request building blocks
            if (string.IsNullOrWhiteSpace(address))
                throw new ArgumentNullException(nameof(address));
            if (httpMethod == null)
                throw new ArgumentNullException(nameof(httpMethod));

            // initialize an http request
            using (var request = new HttpRequestMessage(httpMethod, GetQualifiedUri(address)))
            {
                // an http request is explicitly sent to avoid overhead and other unanticipated side effects from rate limiting filters
                AuthenticateRequest(request);

                // messaging tier
                using (var response = await _httpClient.SendAsync(request))
                {
                    CheckResponse(response);

                    // strings are allowable outputs, is this request expecting one?
                    if (typeof(TOut).Equals(typeof(string)))
                        return await response.Content.ReadAsStringAsync() as TOut;

                    // deserialization instructions, have nulls as undefined in case there are clever people out there who want to take advantage of the signals created for that content
                    var serializer = new JsonSerializer
                    {
                        NullValueHandling = NullValueHandling.Ignore
                    };

                    // translation
                    using (var sr = new StreamReader(await response.Content.ReadAsStreamAsync()))
                        using (var jtr = new JsonTextReader(sr))
                            return serializer.Deserialize<TOut>(jtr);
                }
            }
        }

        /// <summary>
        /// The caller builds the content, which suits multipart uploads; the request disposes it
        /// when it is disposed.
        /// </summary>
        public async Task<TOut> SendAsync<TOut>(string address, HttpMethod httpMethod, HttpContent content)
            where TOut : class
        {
            // validate request building blocks
            if (string.IsNullOrWhiteSpace(address))
                throw new ArgumentNullException(nameof(address));
            if (httpMethod == null)
                throw new ArgumentNullException(nameof(httpMethod));
            if (content == null)
                throw new ArgumentNullException(nameof(content));

            // initialize an http request
            using (var request = new HttpRequestMessage(httpMethod, GetQualifiedUri(address)))
            {
                // the methods offered by the client will require secured communication
                AuthenticateRequest(request);

                // the normal expected content, with the "Files" requirement being a special case covered by another overload
                request.Content = content;

                // messaging tier
                using (var response = await _httpClient.SendAsync(request))
                {
                    CheckResponse(response);

                    // strings are allowable outputs, is this request expecting one?
                    if (typeof(TOut).Equals(typeof(string)))
                        return await response.Content.ReadAsStringAsync() as TOut;

                    // deserialization instructions, have nulls as undefined in case there are clever people out there who want to take advantage of the signals created for that content
                    var serializer = new JsonSerializer
                    {
                        NullValueHandling = NullValueHandling.Ignore
                    };

                    // translation
                    using (var sr = new StreamReader(await response.Content.ReadAsStreamAsync()))
                        using (var jtr = new JsonTextReader(sr))
                            return serializer.Deserialize<TOut>(jtr);
                }
            }
        }

        /// <summary>
        /// The value is written as UTF-8 JSON with null members left out, and the same serializer
        /// settings are used to read the response.
        /// </summary>
        public async Task<TOut> SendAsync<TIn, TOut>(string address, HttpMethod httpMethod, TIn value)
            where TIn : class
            where TOut : class
        {
            if (string.IsNullOrWhiteSpace(address))
                throw new ArgumentNullException(nameof(address));
            if (httpMethod == null)
                throw new ArgumentNullException(nameof(httpMethod));

            // initialize an http request
            using (var request = new HttpRequestMessage(httpMethod, GetQualifiedUri(address)))
            {
                // the methods offered by the client will require secured communication
                AuthenticateRequest(request);

                // initialize a serializer specific toa json text
                var serializer = new JsonSerializer
                {
                    // the API is confused about null objects in json as inputs, so remove them
                    NullValueHandling = NullValueHandling.Ignore,
                };

                // serialize json output to memory in a neutral encoding to avoid encoding issues later
                using (var ms = new MemoryStream())
                    using (var sw = new StreamWriter(ms))
                        using (var jtw = new JsonTextWriter(sw))
                        {
                            // commit the request to json formatted memory, having the serializer do the heavy lifting
                            serializer.Serialize(jtw, value);
                            // The writer must be flushed before the buffer is read, or the tail of
                            // the JSON would still sit in the StreamWriter and be cut off.
                            jtw.Flush();
                            // StreamWriter writes UTF-8 without a byte order mark by default, so
                            // decoding the buffer as UTF-8 gives back the JSON text unchanged.
                            request.Content = new StringContent(Encoding.UTF8.GetString(ms.ToArray()), Encoding.UTF8, "application/json");
                        }

                // messaging tier
                using (var response = await _httpClient.SendAsync(request))
                {
                    CheckResponse(response);

                    // strings are allowable outputs, is this request expecting one?
                    if (typeof(TOut).Equals(typeof(string)))
                        return await response.Content.ReadAsStringAsync() as TOut;

                    // translation
                    using (var sr = new StreamReader(await response.Content.ReadAsStreamAsync()))
                        using (var jtr = new JsonTextReader(sr))
                            return serializer.Deserialize<TOut>(jtr);
                }
            }
        }
        #endregion

        #region access
        /// <summary>
        /// Each access builds a new lightweight wrapper over this client; they hold no state of
        /// their own.
        /// </summary>
        public IUsers Users
        {
            get { return new Users(this); }
        }

        public IQuickInvoices QuickInvoices
        {
            get { return new QuickInvoices(this); }
        }

        public IContacts Contacts
        {
            get { return new Contacts(this); }
        }

        public ILocations Locations
        {
            get { return new Locations(this); }
        }

        public ITransactions Transactions
        {
            get { return new Transactions(this); }
        }

        public INotes Notes
        {
            get { return new Notes(this); }
        }

        public IQuickInvoiceSettings QuickInvoiceSettings
        {
            get { return new QuickInvoiceSettings(this); }
        }
        #endregion
    }
}
