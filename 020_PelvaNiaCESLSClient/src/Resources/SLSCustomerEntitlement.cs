using System;
using System.Diagnostics;
using PelvaNia.CE.SLS.Client.LicenseService;
using PelvaNia.CE.SLS.Client.Utilities;

namespace PelvaNia.CE.SLS.Client.Resources
{
    /// <summary>Tells the service that the session's entitlement has been delivered.</summary>
    internal sealed class SLSCustomerEntitlement : SLSResource
    {
        internal SLSCustomerEntitlement(SLSClient clientContext)
            : base(clientContext)
        {
        }

        public void DeliveryReceipt()
        {
            var request = new CustomerEntitlementDeliveryReceipt { SessionID = ClientContext.Session.Id };
            try
            {
                ClientContext.ApiReliability.PerformRetryExecute(() => ClientContext.ServiceInstance.CustomerEntitlementDeliveryReceipt(request));
            }
            catch (Exception ex)
            {
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "An exception occurred attempting CustomerEntitlementDeliveryReceipt: " + ex.GenerateDiagnosticMessage(true));
                throw TranslateSoapException(ex);
            }
        }
    }

    /// <summary>Checks of the client's certificates and of its standing with the service.</summary>
    internal sealed class SLSLicenseServiceEndpoint : SLSResource, ILicenseServiceEndpoint
    {
        internal SLSLicenseServiceEndpoint(SLSClient clientContext)
            : base(clientContext)
        {
        }

        /// <summary>The service has accepted this client: a session is open.</summary>
        public bool VerifyClientAuthorization()
        {
            return !string.IsNullOrWhiteSpace(ClientContext.Session.Id);
        }

        public bool ValidateSSLCertificate()
        {
            return IsCurrent(ClientContext.Settings.ClientSSLCertificate, ClientContext.Settings.ClientSSLCertificateCollection);
        }

        public bool ValidateSigningCertificate()
        {
            return IsCurrent(ClientContext.Settings.ClientSigningCertificate, ClientContext.Settings.ClientSigningCertificateCollection);
        }

        /// <summary>The single certificate, else the collection's last one, is within its dates.</summary>
        private static bool IsCurrent(System.Security.Cryptography.X509Certificates.X509Certificate2 cert,
            System.Security.Cryptography.X509Certificates.X509Certificate2Collection collection)
        {
            if (cert == null && collection != null && collection.Count > 0)
                cert = collection[collection.Count - 1];
            return cert != null && cert.NotBefore <= DateTime.Now && DateTime.Now <= cert.NotAfter;
        }
    }
}
