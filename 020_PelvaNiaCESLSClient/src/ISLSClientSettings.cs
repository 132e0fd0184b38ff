/*
 * Mutable client configuration: service endpoint URL, SSL and signing certificates, each both as a
 * single certificate and as a collection, a Transient Fault Handling RetryPolicy, a maximum
 * request wait time and a software version string.
 */
using Microsoft.Practices.TransientFaultHandling;
using System;
using System.Security.Cryptography.X509Certificates;

namespace PelvaNia.CE.SLS.Client
{
    public interface ISLSClientSettings
    {
        string ServiceEndpointUrl { get; set; }
        X509Certificate2 ClientSSLCertificate { get; set; }
        X509Certificate2 ClientSigningCertificate { get; set; }
        X509Certificate2Collection ClientSSLCertificateCollection { get; set; }
        X509Certificate2Collection ClientSigningCertificateCollection { get; set; }
        RetryPolicy RetryPolicy { get; set; }
        TimeSpan MaxWaitRequestTimeout { get; set; }
        string SoftwareVersion { get; set; }
    }
}
