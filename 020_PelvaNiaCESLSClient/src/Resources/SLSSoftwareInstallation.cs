/*
 * Retrieves signed software-installation data for a serial number and version in the current
 * session. Register and Unregister throw NotSupportedException. Load calls
 * GetSoftwareInstallations through the retry wrapper and passes the signed block to the inherited
 * LoadFrom for signature checking and caching.
 */
using PelvaNia.CE.SLS.Client.LicenseService;
using PelvaNia.CE.SLS.Client.Interfaces;
using System;
using PelvaNia.CE.SLS.Client.Exceptions;
using PelvaNia.CE.SLS.Client.Utilities;
using System.Diagnostics;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal sealed class SLSSoftwareInstallation : SignedXmlResource, ISLSSoftwareInstallation
    {
        internal SLSSoftwareInstallation(SLSClient clientContext)
            : base(clientContext)
        {
        }



        public void Register()
        {
            throw new System.NotSupportedException();
        }


        public void Unregister()
        {
            throw new System.NotSupportedException();
        }


        /// <summary>
        /// No argument checks or start/end logging happen here; the service receives serialNumber
        /// and versionId exactly as given.
        /// </summary>
        public void Load(string serialNumber, string versionId)
        {
            GetSoftwareInstallations request = new GetSoftwareInstallations
            {
                SessionID = ClientContext.Session.Id,
                SerialNumber = serialNumber,
                VersionID = versionId,
            };

            GetSoftwareInstallationsResponse response = null;
            try
            {
                ClientContext.ApiReliability.PerformRetryExecute(() =>
                {
                    response = ClientContext.ServiceInstance.GetSoftwareInstallations(request);
                });
            }
            catch (Exception ex)
            {
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "An exception occurred attempting GetSoftwareInstallations: " + ex.GenerateDiagnosticMessage(true));
                throw TranslateSoapException(ex);
            }

            // LoadFrom sits outside the try, so its exceptions, such as a missing signing
            // certificate, reach the caller untranslated.
            LoadFrom(response.SignedSoftwareInstallations);
        }

    }
}
