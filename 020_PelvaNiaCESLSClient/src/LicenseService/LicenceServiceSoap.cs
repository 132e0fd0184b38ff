using System;
using System.Net;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace PelvaNia.CE.SLS.Client.LicenseService
{
    /// <summary>SOAP proxy of the licence service, set up from the client's settings.</summary>
    [WebServiceBinding(Name = "LicenceServiceSoap", Namespace = Ns)]
    internal class LicenceServiceSoap : SoapHttpClientProtocol
    {
        internal const string Ns = "http://licence.lic.ssdp.sage.com/types";

        internal LicenceServiceSoap(ISLSClientSettings settings)
        {
            Url = settings.ServiceEndpointUrl;
            if (settings.MaxWaitRequestTimeout > TimeSpan.Zero)
                Timeout = (int)settings.MaxWaitRequestTimeout.TotalMilliseconds;
            if (settings.ClientSSLCertificate != null)
                ClientCertificates.Add(settings.ClientSSLCertificate);
            else if (settings.ClientSSLCertificateCollection != null)
                ClientCertificates.AddRange(settings.ClientSSLCertificateCollection);
        }

        [SoapDocumentMethod(Ns + "/GetSessionID", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("GetSessionIDResponse", Namespace = Ns)]
        public GetSessionIDResponse GetSessionID([XmlElement("GetSessionIDRequest", Namespace = Ns)] GetSessionIDRequest request)
        {
            return (GetSessionIDResponse)Invoke("GetSessionID", new object[] { request })[0];
        }

        [SoapDocumentMethod(Ns + "/CloseSession", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        public void CloseSession([XmlElement("CloseSessionRequest", Namespace = Ns)] CloseSessionRequest request)
        {
            Invoke("CloseSession", new object[] { request });
        }

        [SoapDocumentMethod(Ns + "/GetCustomerEntitlement", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("GetCustomerEntitlementResponse", Namespace = Ns)]
        public GetCustomerEntitlementResponse GetCustomerEntitlement([XmlElement("GetCustomerEntitlementRequest", Namespace = Ns)] GetCustomerEntitlementRequest request)
        {
            return (GetCustomerEntitlementResponse)Invoke("GetCustomerEntitlement", new object[] { request })[0];
        }

        [SoapDocumentMethod(Ns + "/CustomerEntitlementDeliveryReceipt", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        public void CustomerEntitlementDeliveryReceipt([XmlElement("CustomerEntitlementDeliveryReceipt", Namespace = Ns)] CustomerEntitlementDeliveryReceipt request)
        {
            Invoke("CustomerEntitlementDeliveryReceipt", new object[] { request });
        }

        [SoapDocumentMethod(Ns + "/GetSoftwareInstallations", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("GetSoftwareInstallationsResponse", Namespace = Ns)]
        public GetSoftwareInstallationsResponse GetSoftwareInstallations([XmlElement("GetSoftwareInstallations", Namespace = Ns)] GetSoftwareInstallations request)
        {
            return (GetSoftwareInstallationsResponse)Invoke("GetSoftwareInstallations", new object[] { request })[0];
        }

        [SoapDocumentMethod(Ns + "/NotifyLicenceInfringement", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("NotifyLicenceInfringementResult", Namespace = Ns)]
        public bool NotifyLicenceInfringement([XmlElement("NotifyLicenceInfringement", Namespace = Ns)] NotifyLicenceInfringement request)
        {
            return (bool)Invoke("NotifyLicenceInfringement", new object[] { request })[0];
        }
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class Property
    {
        public string Name;
        public string Value;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class GetSessionIDRequest
    {
        public string SourceID;
        public string SourceVersion;
        public DateTime ClientDateTime;
        public string Locale;
        public string CustomerID;
        public string SerialNumber;
        public Property[] AdditionalInfo;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class GetSessionIDResponse
    {
        public string SessionID;
        public DateTime? ServerDateTime;
        public CustomerRelationship CustomerRelationship;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class CloseSessionRequest
    {
        public string SessionID;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class GetCustomerEntitlementRequest
    {
        public string SessionID;
        public string HardwareSignature;
        public Property[] Properties;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class GetCustomerEntitlementResponse
    {
        public string SignedEntitlements;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class CustomerEntitlementDeliveryReceipt
    {
        public string SessionID;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class GetSoftwareInstallations
    {
        public string SessionID;
        public string SerialNumber;
        public string VersionID;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class GetSoftwareInstallationsResponse
    {
        public string SignedSoftwareInstallations;
    }

    [XmlType(Namespace = LicenceServiceSoap.Ns)]
    public class NotifyLicenceInfringement
    {
        public string SessionID;
        public string SerialNumber;
        public string InfringementCode;
        public string InfringementDetails;
        public string SoftwareID;
        public string VersionID;
        public string HardwareSignature;
        public Property[] Properties;
    }
}
