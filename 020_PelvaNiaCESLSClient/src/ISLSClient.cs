/*
 * Gathers a client's settings, logging, session and resource accessors (customer, entitlement,
 * software, installations, infringement, endpoint) behind one disposable object, plus one call
 * that registers customer and software together.
 */
using PelvaNia.CE.SLS.Client.Interfaces;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSClient : System.IDisposable
    {
        ISLSClientSettings Settings { get; }
        ISLSClientLogging Logging { get; }
        ISLSSession Session { get; }
        ISLSCustomer Customer { get; }
        ISLSSignedEntitlement SignedEntitlement { get; }
        ISLSSoftware Software { get; }
        ISLSSoftwareInstallation SoftwareInstallations { get; }
        ISLSLicenseInfringement LicenseInfringement { get; }
        ILicenseServiceEndpoint LicenseServiceEndpoint { get; }

        void RegisterCustomerAndSoftware();
    }
}
