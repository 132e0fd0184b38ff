/*
 * Fetches the customer's signed entitlement for the current session and exposes it as a model.
 * Load calls GetCustomerEntitlement through the retry wrapper and calls DeliveryReceipt on
 * ClientContext.CustomerEntitlement. It then passes the signed block to the inherited LoadFrom,
 * which verifies the signature and caches the block. ParsedCache deserializes the verified XML
 * into an Entitlement.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Xml;
using System.Xml.Serialization;
using PelvaNia.CE.SLS.Client.Exceptions;
using PelvaNia.CE.SLS.Client.Models;
using PelvaNia.CE.SLS.Client.Utilities;
using PelvaNia.CE.SLS.Client.LicenseService;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal class SLSSignedEntitlement : SignedXmlResource, ISLSSignedEntitlement
    {
        internal SLSSignedEntitlement(SLSClient clientContext)
            : base(clientContext)
        {
        }


        public Entitlement ParsedCache
        {
            // Nothing is cached: each read decodes RawCache again and deserializes it again.
            get { return ParseEntitlementModelFromDecodedCache(); }
        }



        private Entitlement ParseEntitlementModelFromDecodedCache()
        {
            // After a failed signature check LoadFrom leaves RawCache empty, so the decoded text
            // is empty and null is returned.
            if (string.IsNullOrWhiteSpace(this.DecodedCache))
                return null;

            // The root element is deserialized as SignedEntitlement, and only its Entitlement
            // member is returned.
            XmlSerializer serializer = new XmlSerializer(typeof(SignedEntitlement));
            using (XmlReader reader = XmlReader.Create(new StringReader(this.DecodedCache)))
            {
                SignedEntitlement result = (SignedEntitlement)serializer.Deserialize(reader);
                return result.Entitlement;
            }
        }


        /// <summary>
        /// Key/value pairs are sent to the service as Property items, and a null hardwareSignature
        /// is sent as an empty string.
        /// </summary>
        public void Load(string hardwareSignature = null, List<KeyValuePair<string, string>> properties = null)
        {
            ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, string.Format("SLSSignedEntitlement.Load started"));
            // An empty array is sent rather than null when no properties are given.
            LicenseService.Property[] propertiesArray = new LicenseService.Property[0];

            if (properties != null)
                propertiesArray = properties.Select(x => new LicenseService.Property { Name = x.Key, Value = x.Value }).ToArray();

            //Prepare the request
            GetCustomerEntitlementRequest request = new GetCustomerEntitlementRequest
            {
                HardwareSignature = hardwareSignature ?? string.Empty,
                SessionID = ClientContext.Session.Id,
                Properties = propertiesArray
            };

            try
            {
                //Make the request
                GetCustomerEntitlementResponse response = null;
                // The request carries Session.Id, so Open must have succeeded beforehand.
                ClientContext.ApiReliability.PerformRetryExecute(() =>
                {
                    response = ClientContext.ServiceInstance.GetCustomerEntitlement(request);
                });

                // DeliveryReceipt runs before LoadFrom, so it happens even when the signature
                // check then fails. Exceptions from it and from LoadFrom fall into the same catch.
                ClientContext.CustomerEntitlement.DeliveryReceipt();
                //Load the signed response
                LoadFrom(response.SignedEntitlements);
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Verbose, 0, string.Format("SLSSignedEntitlement.Load completed"));
            }
            catch (Exception ex)
            {
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "An exception occurred attempting GetCustomerEntitlement: " + ex.GenerateDiagnosticMessage(true));
                // Translation works on message text, so local errors such as the
                // missing-certificate ClientCertificateException are remapped by their wording
                // like service faults.
                throw TranslateSoapException(ex);
            }
        }
    }
}
