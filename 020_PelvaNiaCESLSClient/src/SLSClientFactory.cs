using System;
using System.Configuration;
using System.Net;
using Microsoft.Practices.TransientFaultHandling;

namespace PelvaNia.CE.SLS.Client
{
    /// <summary>
    /// Makes clients. The service addresses come from the host's appSettings
    /// (SLS.StagingEndpointUrl, SLS.ProductionEndpointUrl and their Deprecated... forms).
    /// </summary>
    public class SLSClientFactory : ISLSClientFactory
    {
        public string DefaultStagingEndpointUrl { get { return ConfigurationManager.AppSettings["SLS.StagingEndpointUrl"]; } }
        public string DefaultProductionEndpointUrl { get { return ConfigurationManager.AppSettings["SLS.ProductionEndpointUrl"]; } }
        public string DeprecatedStagingEndpointUrl { get { return ConfigurationManager.AppSettings["SLS.DeprecatedStagingEndpointUrl"]; } }
        public string DeprecatedProductionEndpointUrl { get { return ConfigurationManager.AppSettings["SLS.DeprecatedProductionEndpointUrl"]; } }

        /// <summary>A client on the given endpoint, or on the production one; three retries of transient faults.</summary>
        public ISLSClient CreateClient(string serviceEndpoint = null)
        {
            var settings = new SLSClientSettings
            {
                ServiceEndpointUrl = serviceEndpoint ?? DefaultProductionEndpointUrl,
                MaxWaitRequestTimeout = TimeSpan.FromSeconds(100),
                RetryPolicy = new RetryPolicy(CreateErrorDetectionStrategy(), 3, TimeSpan.FromSeconds(1), TimeSpan.FromSeconds(10), TimeSpan.FromSeconds(2))
            };
            return new SLSClient(settings);
        }

        public ITransientErrorDetectionStrategy CreateErrorDetectionStrategy()
        {
            return new SLSErrorDetectionStrategy();
        }

        /// <summary>
        /// A connection that failed or timed out is tried again; an answer of the service (a fault)
        /// is final.
        /// </summary>
        private sealed class SLSErrorDetectionStrategy : ITransientErrorDetectionStrategy
        {
            public bool IsTransient(Exception ex)
            {
                var web = ex as WebException;
                if (web == null)
                    return ex is TimeoutException;
                return web.Status == WebExceptionStatus.ConnectFailure || web.Status == WebExceptionStatus.Timeout
                    || web.Status == WebExceptionStatus.NameResolutionFailure || web.Status == WebExceptionStatus.ConnectionClosed;
            }
        }
    }
}
