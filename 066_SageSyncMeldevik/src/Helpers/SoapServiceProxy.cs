/*
 * Runs one service call through a client from the factory, retrying communication and timeout
 * failures after exponentially growing sleeps. CallServiceMethod creates a new client for each
 * attempt, opens it, runs the caller's delegate, closes it and returns the result. On a retryable
 * failure the client is aborted and CheckForRetry either sleeps and allows another pass or throws.
 * Any other failure, or running out of retries, surfaces as SyncServiceException wrapping the
 * cause. Subscribers to TraceEvent receive retry and timing messages.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.ServiceModel;
using System.Threading;

namespace Sage.Sync.Meldevik.Helpers {
    internal sealed class SoapServiceProxy<C> where C : ICommunicationObject {
        #region Delegates

        /// <summary>
        /// Notifies of service events that occur
        /// </summary>
        /// <param name="eventType">Specifies the type of event that has occurred, see System.Diagnostics.TraceEventType for more information</param>
        /// <param name="id">An id number in the range of 0 to 65,535</param>
        /// <param name="format">A .Net string format</param>
        /// <param name="args"></param>
        public delegate void TraceEventDelegate(TraceEventType eventType, int id, string format, params Object[] args);

        #endregion

        #region Events

        public event TraceEventDelegate TraceEvent;

        #endregion

        #region Properties

        public int MaxAttempts { get; private set; }
        public int WaitTime { get; private set; }
        public string ServiceName { get; private set; }

        /// <summary>
        /// Called once per attempt, so a client that faulted is never used again.
        /// </summary>
        private Func<C> CreateClient { get; set; }

        #endregion
        #region Constructor

        public SoapServiceProxy(string serviceName, Func<C> createClient, int maxAttempts, int waitTime) {
            MaxAttempts = maxAttempts;
            WaitTime = waitTime;
            ServiceName = serviceName;
            CreateClient = createClient;
        }

        #endregion

        #region Public Methods

        public TResult CallServiceMethod<TResult>(Func<C, TResult> method) {
            // Taken before the first attempt, so the logged total includes every retry and sleep.
            var startTime = DateTime.UtcNow;

            TraceEvent?.Invoke(TraceEventType.Verbose, 0, "Max number of attempts to make when calling service {0}: {1}", ServiceName, MaxAttempts);
            var retryCount = 0;
            Exception exception = null;

            do {
                C client = CreateClient();
                try {
                    client.Open();
                    // the method delegate contains the logic to make the service call
                    TResult result = method(client);
                    // Close sits inside the try, so a failure while closing is handled like a
                    // failure of the call, and a retry runs the method delegate again.
                    client.Close();
                    TraceEvent?.Invoke(TraceEventType.Information, 0, "{0} service call took a total of {1} ms with {2} retries", ServiceName, (DateTime.UtcNow - startTime).TotalMilliseconds, retryCount);
                    return result;
                }
                catch (AggregateException e) {
                    // An AggregateException is retried only if at least one inner exception is a
                    // communication or timeout failure; otherwise it is wrapped and thrown at
                    // once.
                    if (e.InnerExceptions.Any(ex => ex is CommunicationException || ex is TimeoutException)) {
                        client.Abort();
                        exception = e;
                        // In a do-while, continue jumps to the loop condition, so CheckForRetry
                        // still runs.
                        continue;
                    }
                    client.Abort();
                    throw new SyncServiceException(ServiceName, e);
                }
                catch (CommunicationException e) {
                    client.Abort();
                    exception = e;
                    continue;
                }
                catch (TimeoutException e) {
                    client.Abort();
                    exception = e;
                    continue;
                }
                catch (Exception e) {
                    client.Abort();
                    throw new SyncServiceException(ServiceName, e);
                }
            } while (CheckForRetry(ref retryCount, exception));

            // this will not be reached, but is necessary for the compiler
            throw new SyncServiceException(ServiceName, exception);
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Allows MaxAttempts retries, so MaxAttempts + 1 calls in all. With MaxAttempts 5 and
        /// WaitTime 500, the sleeps are 500·2¹ = 1000, then 2000, 4000, 8000 and 16000 ms; the
        /// sixth failure throws. With MaxAttempts 0, the first failure throws without sleeping.
        /// </summary>
        private bool CheckForRetry(ref int retryCount, Exception ex)
            {
                if (retryCount < MaxAttempts) {
                    retryCount++;
                    TraceEvent?.Invoke(TraceEventType.Information, 0, "Retrying failed service call to {0}. retry {1} of {2}\n{3}", ServiceName, retryCount, MaxAttempts, ex.ToString());
                    Thread.Sleep(Convert.ToInt32(WaitTime * Math.Pow(2, retryCount)));
                    return true;
                }

                // Throws instead of returning false, so the loop only ends by returning a result
                // or by an exception.
                throw new SyncServiceException(ServiceName, ex);
            }

        #endregion

    }
}
