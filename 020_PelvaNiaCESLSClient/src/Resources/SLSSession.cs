/*
 * Holds the licence-service session whose Id the other resources put into their requests. Open
 * validates its inputs, requests a session with GetSessionID through the retry wrapper, and stores
 * the Id, server time, customer and serial number only on success. Close sends CloseSession once
 * and clears the Id and server time, whether or not the service call succeeds.
 * SLSLicenseInfringement, SLSSignedEntitlement and SLSSoftwareInstallation all read Id, so Open
 * must succeed before they are used.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using PelvaNia.CE.SLS.Client.Exceptions;
using PelvaNia.CE.SLS.Client.Utilities;
using PelvaNia.CE.SLS.Client.LicenseService;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal sealed class SLSSession : SLSResource, ISLSSession
    {
        //Constructors
        //============
        internal SLSSession(SLSClient clientContext)
            : base(clientContext)
        {
        }

        //Properties
        //==========
        public DateTime? ServerDateTime { get; private set; }
        /// <summary>
        /// Null until Open succeeds, and set to null again by Close.
        /// </summary>
        public string Id { get; private set; }
        /// <summary>
        /// Keeps the last successful Open's value; Close does not clear it.
        /// </summary>
        public string CustomerId { get; private set; }
        public string SerialNumber { get; private set; }

        /// <summary>
        /// sourceVersion is sent as its decimal string (3 becomes "3"), and ClientDateTime is
        /// stamped with the current UTC time.
        /// </summary>
        public void Open(string sourceId, int sourceVersion, string customerId, string serialNumber, List<KeyValuePair<string, string>> additionalInfo = null, string locale = null)
        {
            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, string.Format("SLSSession.Open started"));
            //log params
            if (ClientContext.LoggingInternal.TraceSource != null && ClientContext.LoggingInternal.TraceSource.Switch.ShouldTrace(TraceEventType.Information))
            {
                StringBuilder strBuilder = new StringBuilder();
                // Concatenating a null argument yields an empty bracket, so null and empty values
                // log the same.
                strBuilder.Append("sourceID=[" + sourceId + "],");
                strBuilder.Append(string.Format("sourceVersion=[{0}],", sourceVersion));
                strBuilder.Append("customerId=[" + customerId + "],");
                strBuilder.Append("serialNumber=[" + serialNumber + "],");

                if (additionalInfo != null)
                {
                    strBuilder.Append(string.Format("additionalInfo[{0}]=", additionalInfo.Count));
                    int index = 0;
                    foreach (KeyValuePair<string, string> kvp in additionalInfo)
                    {
                        // Entries are written with zero-based positions and no separators between
                        // them.
                        strBuilder.Append(string.Format("[{0}] {{ Name=[{1}], Value=[{2}] }}", index, kvp.Key, kvp.Value));
                        index++;
                    }
                }
                // The locale segment appears only when a locale is given, with its own leading
                // comma.
                if (locale != null)
                    strBuilder.Append(",locale=[" + locale + "],");

                ClientContext.LoggingInternal.LogEvent(TraceEventType.Information, 0, strBuilder.ToString());
            }

            //Mininum required arguments parameter validation
            if (string.IsNullOrEmpty(sourceId))
                throw new UnknownSourceIDException("A sourceID is required");
            // These checks use IsNullOrEmpty, so whitespace-only values pass, unlike the
            // whitespace checks in Notify.
            if (string.IsNullOrEmpty(customerId))
                throw new VerificationMismatchException("A customerId is required");
            // An empty serialNumber is accepted only when additionalInfo has an entry whose key
            // equals the postcode key in the check, ignoring case. For example, a null serial with
            // a single such entry in upper case passes, while a null serial with null
            // additionalInfo throws.
            if (string.IsNullOrEmpty(serialNumber) && (additionalInfo == null || additionalInfo.Exists(x => x.Key.Equals("sage.postCode", StringComparison.OrdinalIgnoreCase)) == false))
                throw new VerificationMismatchException("A serialNumber or sage.postCode is required");

            // An empty array is sent rather than null when there is no additional info.
            LicenseService.Property[] additionalInfoArray = new LicenseService.Property[0];
            if (additionalInfo != null)
                additionalInfoArray = additionalInfo.Select(x => new LicenseService.Property { Name = x.Key, Value = x.Value }).ToArray();
            // Locale is passed as given and may be null.
            LicenseService.GetSessionIDRequest request = new LicenseService.GetSessionIDRequest
            {
                SourceID = sourceId,
                SourceVersion = sourceVersion.ToString(),
                ClientDateTime = DateTime.UtcNow,
                Locale = locale,
                CustomerID = customerId,
                SerialNumber = serialNumber,
                AdditionalInfo = additionalInfoArray,
            };

            // The request runs inside the retry wrapper. If it throws, the catch translates the
            // error, so response is used below only after the call returned without an exception.
            GetSessionIDResponse response = null;
            try
            {
                ClientContext.ApiReliability.PerformRetryExecute(() =>
                {
                    response = ClientContext.ServiceInstance.GetSessionID(request);
                });
            }
            catch (Exception ex)
            {
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "An exception occurred attempting SLSSession.Open: " + ex.GenerateDiagnosticMessage(true));
                throw TranslateSoapException(ex);
            }

            // State is updated only after the call succeeds, so a failed Open leaves the previous
            // session values unchanged.
            this.Id = response.SessionID;
            this.ServerDateTime = response.ServerDateTime;
            this.CustomerId = customerId;
            this.SerialNumber = serialNumber;

            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, "SLSSession.Open completed");
        }


        /// <summary>
        /// Returns at once when Id is null, either because the session was never opened or because
        /// it is already closed, so repeated calls are harmless.
        /// </summary>
        public void Close()
        {
            // If we don't have a valid session id, then just escape politely, cause odds are we didn't ever call open first!
            if (this.Id == null) return;

            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, "SLSSession.Close started");

            // The request captures the Id before it is cleared below.
            CloseSessionRequest request = new CloseSessionRequest { SessionID = this.Id };
            try
            {
                // Clearing happens before the service call, so the local session counts as closed
                // even if CloseSession fails.
                this.Id = null;
                this.ServerDateTime = null;
                // This call does not go through the retry wrapper.
                ClientContext.ServiceInstance.CloseSession(request);
            }
            catch (Exception ex)
            {
                // Service errors are only logged; Close does not throw them and does not translate
                // them.
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "An exception occurred attempting CloseSession: " + ex.GenerateDiagnosticMessage(true));
            }

            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, "SLSSession.Close completed");
        }
    }
}
