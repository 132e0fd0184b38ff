/*
 * Fetches a merchant's status with a bearer-token GET to BaseUrl plus the status path, and returns
 * the HTTP code and the parsed JSON body. GetStatus checks the token, starts InvokeGetStatus, and
 * blocks through WaitWithPumping so the calling thread's dispatcher keeps pumping while it waits.
 * InvokeGetStatus runs the request in an inner task that fills one shared MerchantStatusResponse.
 * An outer task waits up to the timeout, surfaces faults and turns an unfinished request into a
 * TimeoutException. Faults that reach GetStatus are rethrown as their innermost exception.
 */
using System;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Threading;
using System.Threading.Tasks;

namespace Sage.PaymentCenter.Merchant
{
    public static class MerchantAccount
    {
        /// <summary>
        /// Internal and writable, so code in this assembly can point every later status request at
        /// another host.
        /// </summary>
        internal static string BaseUrl = "https://www.sageexchange.com";
        private const string StatusUrlPath = "/paymentcenter/api/v1/MerchantApplication/Status";

        private const string BearerHeader = "Bearer";

        /// <summary>
        /// Walks InnerException to the bottom: an AggregateException wrapping another
        /// AggregateException wrapping an HttpRequestException returns the HttpRequestException.
        /// The message is used only when no exception is passed.
        /// </summary>
        private static Exception GetRootException(Exception exception, string message)
        {
            if (exception == null) return new ApplicationException(message);
            while (exception.InnerException != null)
            {
                exception = exception.InnerException;
            }
            return exception;
        }

        private static Task<MerchantStatusResponse> InvokeGetStatus(string apiToken, int timeout)
        {
            return Task.Run(() =>
            {
                var result = new MerchantStatusResponse { ApiToken = apiToken };
                // A non-negative timeout also cancels the HTTP request after that many
                // milliseconds, and a negative one leaves it uncancelled.
                var cancel = timeout >= 0 ? new CancellationTokenSource(timeout) : new CancellationTokenSource();
                var requestTask = Task.Run(async () =>
                {
                    using (var client = new HttpClient())
                    {
                        client.BaseAddress = new Uri(MerchantAccount.BaseUrl);
                        client.DefaultRequestHeaders.Clear();
                        client.DefaultRequestHeaders.Authorization = new AuthenticationHeaderValue(BearerHeader, apiToken);
                        using (var response = await client.GetAsync(MerchantAccount.StatusUrlPath, cancel.Token))
                        {
                            result.StatusCode = (int)response.StatusCode;
                            var body = await response.Content.ReadAsStringAsync();
                            // An empty body leaves in place the default instance set by the
                            // MerchantStatusResponse constructor.
                            if (!string.IsNullOrEmpty(body))
                            {
                                result.MerchantStatus = Newtonsoft.Json.JsonConvert.DeserializeObject<global::Sage.PaymentCenter.MerchantStatusResult>(body);
                            }
                            return result;
                        }
                    }
                }, cancel.Token);
                requestTask.Wait(timeout);
                if (requestTask.IsFaulted)
                {
                    throw requestTask.Exception ?? new AggregateException("Unknown exception raised during InvokeGetStatus.");
                }
                // With a timeout of 0 the wait returns at once, and an unfinished request yields
                // the partly filled result, possibly with StatusCode still 0, rather than a
                // TimeoutException.
                if (!requestTask.IsCompleted && timeout != 0)
                {
                    throw new TimeoutException("The operation did not complete within the specified time.");
                }
                return result;
            });
        }

        /// <summary>
        /// Refresh the status of the merchant. If the parameter is not valid an exception is thrown.
        /// </summary>
        /// <param name="apiToken">The API token used to authorize the request.</param>
        /// <param name="timeout">The milliseconds to wait while attempting to refresh the status.</param>
        /// <exception cref="TimeoutException">Thrown when the operation did not complete within the specified time.</exception>
        public static MerchantStatusResponse GetStatus(string apiToken, int timeout)
        {
            // An empty token is rejected the same way as null.
            if (string.IsNullOrEmpty(apiToken)) throw new ArgumentNullException(nameof(apiToken));
            var statusTask = InvokeGetStatus(apiToken, timeout);
            statusTask.WaitWithPumping();
            if (statusTask.IsFaulted) throw GetRootException(statusTask.Exception, "Unknown exception in GetStatus.");
            return statusTask.Result;
        }
    }
}
