/*
 * Sends a licence-infringement notice for the current session to the licence service. Notify logs
 * its arguments when Information tracing is on, then checks for a session Id and the mandatory
 * arguments. It copies the Property list into the service's Property array and calls
 * NotifyLicenceInfringement through ApiReliability.PerformRetryExecute. Failures are logged and
 * rethrown as SLSException subtypes by TranslateSoapException. Session.Open must have succeeded
 * first, because the request carries ClientContext.Session.Id.
 */
using PelvaNia.CE.SLS.Client.Exceptions;
using PelvaNia.CE.SLS.Client.Interfaces;
using PelvaNia.CE.SLS.Client.Models;
using PelvaNia.CE.SLS.Client.Utilities;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal sealed class SLSLicenseInfringement : SLSResource, ISLSLicenseInfringement
    {
        //Constructors
        //============
        internal SLSLicenseInfringement(SLSClient clientContext)
            : base(clientContext)
        {
        }


        /// <summary>
        /// Returns the boolean the service returns; hardwareSignature and properties are optional,
        /// the other strings are mandatory.
        /// </summary>
        public bool Notify(string serialNumber, string infringementCode, string infringementDetails, string softwareID, string versionID, string hardwareSignature = null, List<Property> properties = null)
        {
            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, string.Format("SLSLicenseInfringement.Notify started"));
            //log params
            if (ClientContext.LoggingInternal.TraceSource != null && ClientContext.LoggingInternal.TraceSource.Switch.ShouldTrace(TraceEventType.Information))
            {
                // The parameter string is built only when the switch would emit Information. Nulls
                // are logged as empty brackets; for example, serialNumber "A1" with a null
                // infringementCode gives "serialNumber=[A1],infringementCode=[],".
                StringBuilder strBuilder = new StringBuilder();
                strBuilder.Append("serialNumber=[" + (serialNumber ?? string.Empty) + "],");
                strBuilder.Append("infringementCode=[" + (infringementCode ?? string.Empty) + "],");
                strBuilder.Append("infringementDetails=[" + (infringementDetails ?? string.Empty) + "],");
                strBuilder.Append("softwareID=[" + (softwareID ?? string.Empty) + "],");
                strBuilder.Append("versionID=[" + (versionID ?? string.Empty) + "],");
                strBuilder.Append("hardwareSignature=[" + (hardwareSignature ?? string.Empty) + "],");

                if (properties != null)
                {
                    strBuilder.Append(string.Format("properties[{0}]=", properties.Count));
                    int index = 0;
                    foreach (Property kvp in properties)
                    {
                        // Entries get zero-based positions and no separator, e.g. "[0] { Name=[k],
                        // Value=[v] }[1] {...}"; the doubled braces emit literal braces.
                        strBuilder.Append(string.Format("[{0}] {{ Name=[{1}], Value=[{2}] }}", index, kvp.Name ?? string.Empty, kvp.Value ?? string.Empty));
                        index++;
                    }
                }

                ClientContext.LoggingInternal.LogEvent(TraceEventType.Information, 0, strBuilder.ToString());
            }

            // Logging happens before validation, so invalid calls are still traced. The session
            // check comes first, so with no open session UnknownSessionIDException wins over any
            // argument error.
            if (string.IsNullOrWhiteSpace(ClientContext.Session.Id))
                throw new UnknownSessionIDException("The SessionID is not recognised or has expired");
            // Null, empty and whitespace-only values all raise ArgumentNullException. The checks
            // run in order, so only the first missing argument is reported.
            if (string.IsNullOrWhiteSpace(serialNumber))
                throw new ArgumentNullException("serialNumber", "The serialNumber parameter is mandatory");
            if (string.IsNullOrWhiteSpace(infringementCode))
                throw new ArgumentNullException("infringementCode", "The infringementCode parameter is mandatory");
            if (string.IsNullOrWhiteSpace(infringementDetails))
                throw new ArgumentNullException("infringementDetails", "The infringementDetails parameter is mandatory");
            if (string.IsNullOrWhiteSpace(softwareID))
                throw new ArgumentNullException("softwareID", "The softwareID parameter is mandatory");
            if (string.IsNullOrWhiteSpace(versionID))
                throw new ArgumentNullException("versionID", "The versionID parameter is mandatory");

            // The service receives an empty array rather than null when no properties are given.
            LicenseService.Property[] propertiesArray = new LicenseService.Property[0];
            if (properties != null)
                propertiesArray = properties.Select(x => new LicenseService.Property { Name = x.Name, Value = x.Value }).ToArray();
            // A null hardwareSignature is sent as an empty string.
            LicenseService.NotifyLicenceInfringement request = new LicenseService.NotifyLicenceInfringement
            {
                SessionID = ClientContext.Session.Id,
                SerialNumber = serialNumber,
                InfringementCode = infringementCode,
                InfringementDetails = infringementDetails,
                SoftwareID = softwareID,
                VersionID = versionID,
                HardwareSignature = hardwareSignature ?? string.Empty,
                Properties = propertiesArray
            };

            // The lambda assigns this captured local, so the service result is visible after the
            // wrapper returns; false is returned only when the service itself returned false.
            bool response = false;
            try
            {
                ClientContext.ApiReliability.PerformRetryExecute(() =>
                {
                    response = ClientContext.ServiceInstance.NotifyLicenceInfringement(request);
                });
            }
            catch (Exception ex)
            {
                // Every exception type is logged with diagnostic detail, then replaced by the
                // translated SLSException, which keeps ex as its inner exception.
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "An exception occurred attempting SLSLicenseInfringement.Notify: " + ex.GenerateDiagnosticMessage(true));
                throw TranslateSoapException(ex);
            }

            // Completion is logged only on the success path.
            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, "SLSLicenseInfringement.Notify completed");
            return response;
        }
    }
}
