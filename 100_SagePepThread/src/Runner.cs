using System;
using System.Runtime.InteropServices;
using System.Threading;
using System.Threading.Tasks;
using Sage.PEP.Client;

namespace Sage.Pep.Thread
{
    /// <summary>
    /// Interface to call by .NET and COM 
    /// </summary>
    [Guid("B2555FBE-2621-4351-B1F1-972528F811AA")]
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IRunner
    {
        /// <summary>
        /// Uploads the address documents.
        /// </summary>
        /// <param name="client">The PEP client instance.</param>
        /// <param name="timeout">The maximum time in milliseconds to wait for the operation to complete.</param>
        /// <returns>Returns null on success or an error string.</returns>
        [DispId(1)]
        object Upload(object client, double timeout);

        /// <summary>
        /// Test connectivity to the PEP service.
        /// </summary>
        /// <param name="client">The PEP client instance.</param>
        /// <param name="timeout">The maximum time in milliseconds to wait for the operation to complete.</param>
        /// <returns>Returns null on success or an error string.</returns>
        [DispId(2)]
        object TestConnectivity(object client, double timeout);

        /// <summary>
        /// Determines whether PEP has been stopped.
        /// </summary>
        /// <param name="client">The PEP client instance.</param>
        /// <param name="timeout">The maximum time in milliseconds to wait for the operation to complete.</param>
        /// <returns>
        /// Returns a blank string for running instances and 'PEP is stopped' for non-running instances.
        /// An error string is returned on failure.
        /// </returns>
        [DispId(3)]
        object IsPepStopped(object client, double timeout);
    }

    /// <summary>
    /// COM interface implementation
    /// </summary>
    [Guid("8CF1C3E4-E0E6-48D8-8565-7D2B3DE53268")]
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.AutoDispatch)]
    public class Runner : IRunner
    {
        /// <summary>
        /// Upper limit on client calls that are counted as started and not yet finished, across all
        /// Runner instances.
        /// </summary>
        const int ThreadCap = 32;

        /// <summary>
        /// Shared counter. It is raised in InvokeMethod and lowered only when the client call
        /// itself ends, so a call that timed out still holds its slot until it returns.
        /// </summary>
        static int _pendingCalls;

        /// <summary>
        /// Invokes the PEP operation on a thread.
        /// </summary>
        /// <param name="client">The PEP client.</param>
        /// <param name="operation">The PEP operation enum.</param>
        /// <param name="timeout">The timeout.</param>
        /// <returns><see cref="Task" /> of type <see cref="object" /></returns>
        /// <exception cref="System.InvalidOperationException">Unknown PEP operation.</exception>
        /// <exception cref="System.TimeoutException">The PEP client operation did not complete within the specified time.</exception>
        static Task<object> InvokeInternal(IPEPClient client, PepOperation operation, int timeout)
        {
            // The outer task does the timed wait, so the calling thread never blocks in Wait and
            // only pumps messages.
            return Task.Run(() => {
                object result = null;
                var task = Task.Run(() => {
                    try {
                        switch (operation) {
                        case PepOperation.TestConnectivity: result = client.TestConnectivity(); break;
                        case PepOperation.IsPepStopped: result = client.IsPEPStopped(); break;
                        case PepOperation.Upload: result = client.Upload(); break;
                        default: throw new InvalidOperationException("Unknown PEP operation.");
                        }
                    } finally {
                        // Releases the slot taken in InvokeMethod whether the client call returns
                        // or throws, including after the caller has stopped waiting.
                        Interlocked.Decrement(ref _pendingCalls);
                    }
                });

                // Task.Wait treats -1 as no limit, and 0 as a check that returns at once.
                try {
                    task.Wait(timeout);
                } catch (AggregateException) {
                    // A faulted call is reported below with the client error text.
                }
                if (task.IsFaulted) {
                    throw new ApplicationException(task.Exception == null ? string.Format("Unknown exception in {0}", operation) : task.Exception.GetBaseException().Message);
                }

                // With a timeout of 0 the current result is returned, even if the call has not
                // finished.
                if (task.IsCompleted || timeout == 0) {
                    return result;
                }

                // The client call is not cancelled and keeps running in the background.
                throw new TimeoutException("The PEP client operation did not complete within the specified time.");
            });
        }

        static object InvokeMethod(IPEPClient client, PepOperation operation, int timeout)
        {
            if (client == null)  {
                throw new ArgumentNullException("client");
            }

            // Reserve a slot before starting the work. The result after incrementing is this
            // call's position, so the 33rd pending call is refused.
            var pendingCalls = Interlocked.Increment(ref _pendingCalls); // Thread-safe increment
            if (pendingCalls > ThreadCap) {
                // Give back the slot that was just taken, so a refused call leaves the count
                // unchanged.
                Interlocked.Decrement(ref _pendingCalls); // Thread-safe decrement
                throw new ApplicationException("Maximum number of uncompleted PEP client operations has been reached.");
            }

            var task = InvokeInternal(client, operation, timeout);
            // Waits while pumping messages rather than blocking, so the calling screen stays
            // responsive.
            task.WaitWithPumping();
            if (!task.IsFaulted) {
                return task.Result;
            }

            if (task.Exception == null) {
                throw new ApplicationException(string.Format("Unknown exception in {0}", operation));
            }

            // The outer task wraps its error in an AggregateException. The inner message holds the
            // timeout or client error text.
            throw new ApplicationException(task.Exception.InnerException == null ? task.Exception.Message : task.Exception.InnerException.Message);
        }

        /// <summary>
        /// Uploads the address documents.
        /// </summary>
        /// <param name="client">The PEP client instance.</param>
        /// <param name="timeout">The time to wait for the method to execute.</param>
        /// <returns>
        /// Returns a blank string for success and an error string for failure.
        /// </returns>
        [ComVisible(true)]
        public object Upload(object client, double timeout)
        {
            // Convert.ToInt32 rounds to the nearest even number at .5, so 1500.5 becomes 1500.
            // Values beyond the int range throw OverflowException. A client that is not an
            // IPEPClient becomes null and is rejected as a null argument.
            return InvokeMethod(client as IPEPClient, PepOperation.Upload, Convert.ToInt32(timeout));
        }

        /// <summary>
        /// Test connectivity to the PEP service.
        /// </summary>
        /// <param name="client">The PEP client instance.</param>
        /// <param name="timeout">The time to wait for the method to execute.</param>
        /// <returns>
        /// Returns a blank string for success and an error string for failure.
        /// </returns>
        [ComVisible(true)]
        public object TestConnectivity(object client, double timeout)
        {
            return InvokeMethod(client as IPEPClient, PepOperation.TestConnectivity, Convert.ToInt32(timeout));
        }

        /// <summary>
        /// Determines whether PEP is not running.
        /// </summary>
        /// <param name="client">The PEP client instance.</param>
        /// <param name="timeout">The time to wait for the method to execute.</param>
        /// <returns>
        /// Returns a blank string for running instances and 'PEP is stopped' for non-running instances.
        /// Returns an error string for failure.
        /// </returns>
        [ComVisible(true)]
        public object IsPepStopped(object client, double timeout)
        {
            return InvokeMethod(client as IPEPClient, PepOperation.IsPepStopped, Convert.ToInt32(timeout));
        }
    }

    enum PepOperation
    {
        TestConnectivity,
        IsPepStopped,
        Upload
    }
}
