using System;
using PelvaNia.CE.SLS.Client.Interfaces;
using PelvaNia.CE.SLS.Client.LicenseService;
using PelvaNia.CE.SLS.Client.Resources;

namespace PelvaNia.CE.SLS.Client
{
    /// <summary>
    /// One connection to the licence service: the settings and log it was made with, the SOAP proxy,
    /// and the resources that share them.
    /// </summary>
    public sealed class SLSClient : ISLSClient
    {
        internal SLSClient(SLSClientSettings settings)
        {
            this.Settings = settings;
            this.LoggingInternal = new SLSClientLogging();
            this.ApiReliability = new SLSApiReliability(settings);
            this.ServiceInstance = new LicenceServiceSoap(settings);
            this.Session = new SLSSession(this);
            this.Customer = new SLSCustomer(this);
            this.SignedEntitlement = new SLSSignedEntitlement(this);
            this.CustomerEntitlement = new SLSCustomerEntitlement(this);
            this.Software = new SLSSoftware(this);
            this.SoftwareInstallations = new SLSSoftwareInstallation(this);
            this.LicenseInfringement = new SLSLicenseInfringement(this);
            this.LicenseServiceEndpoint = new SLSLicenseServiceEndpoint(this);
        }

        public ISLSClientSettings Settings { get; private set; }
        public ISLSClientLogging Logging { get { return LoggingInternal; } }
        public ISLSSession Session { get; private set; }
        public ISLSCustomer Customer { get; private set; }
        public ISLSSignedEntitlement SignedEntitlement { get; private set; }
        public ISLSSoftware Software { get; private set; }
        public ISLSSoftwareInstallation SoftwareInstallations { get; private set; }
        public ISLSLicenseInfringement LicenseInfringement { get; private set; }
        public ILicenseServiceEndpoint LicenseServiceEndpoint { get; private set; }

        internal SLSClientLogging LoggingInternal { get; private set; }
        internal SLSApiReliability ApiReliability { get; private set; }
        internal LicenceServiceSoap ServiceInstance { get; private set; }
        internal SLSCustomerEntitlement CustomerEntitlement { get; private set; }

        public void RegisterCustomerAndSoftware()
        {
            Customer.Update();
            Software.Register();
        }

        /// <summary>Closes an open session and releases the proxy.</summary>
        public void Dispose()
        {
            Session.Close();
            ServiceInstance.Dispose();
        }
    }

    /// <summary>Runs service calls under the settings' retry policy, or once without one.</summary>
    internal sealed class SLSApiReliability
    {
        private readonly ISLSClientSettings settings;

        internal SLSApiReliability(ISLSClientSettings settings)
        {
            this.settings = settings;
        }

        internal void PerformRetryExecute(Action action)
        {
            if (settings.RetryPolicy == null)
                action();
            else
                settings.RetryPolicy.ExecuteAction(action);
        }
    }
}
