/*
 * Creates clients and transient-error detection strategies for Transient Fault Handling retries,
 * and exposes default and deprecated staging and production URLs; CreateClient's endpoint defaults
 * to null.
 */
using Microsoft.Practices.TransientFaultHandling;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSClientFactory
    {
        string DefaultStagingEndpointUrl { get; }
        string DefaultProductionEndpointUrl { get; }
        string DeprecatedStagingEndpointUrl { get; }
        string DeprecatedProductionEndpointUrl { get; }

        ISLSClient CreateClient(string serviceEndpoint = null);

        ITransientErrorDetectionStrategy CreateErrorDetectionStrategy();
    }
}
