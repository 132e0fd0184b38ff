using System;
using System.Security.Cryptography.X509Certificates;
using Microsoft.Practices.TransientFaultHandling;

namespace PelvaNia.CE.SLS.Client
{
    public sealed class SLSClientSettings : ISLSClientSettings
    {
        public string ServiceEndpointUrl { get; set; }
        public X509Certificate2 ClientSSLCertificate { get; set; }
        public X509Certificate2 ClientSigningCertificate { get; set; }
        public X509Certificate2Collection ClientSSLCertificateCollection { get; set; }
        public X509Certificate2Collection ClientSigningCertificateCollection { get; set; }
        public RetryPolicy RetryPolicy { get; set; }
        public TimeSpan MaxWaitRequestTimeout { get; set; }
        public string SoftwareVersion { get; set; }
    }
}
