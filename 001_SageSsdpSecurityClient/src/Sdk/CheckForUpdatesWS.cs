using System;
using System.Net;
using System.Web.Services;
using System.Web.Services.Description;
using System.Web.Services.Protocols;
using System.Xml.Serialization;

namespace Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS
{
    /// <summary>
    /// SOAP proxy of the update service. Each request goes on its own connection (no keep-alive).
    /// </summary>
    [WebServiceBinding(Name = "UpdateServiceSoap", Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class UpdateServiceSoapNotKeepAlive2 : SoapHttpClientProtocol
    {
        public const string Ns = "urn:update-service";

        protected override WebRequest GetWebRequest(Uri uri)
        {
            HttpWebRequest request = (HttpWebRequest)base.GetWebRequest(uri);
            request.KeepAlive = false;
            return request;
        }

        [SoapDocumentMethod(Ns + "/CheckForUpdates", Use = SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Bare)]
        [return: XmlElement("CheckForUpdatesResponse", Namespace = Ns)]
        public CheckForUpdatesResponse CheckForUpdates([XmlElement("CheckForUpdates", Namespace = Ns)] CheckForUpdates request)
        {
            object[] results = this.Invoke("CheckForUpdates", new object[] { request });
            return (CheckForUpdatesResponse)results[0];
        }
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class CheckForUpdates
    {
        public ApplicationInstallation oApplicationInstallation;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class ApplicationInstallation
    {
        public string ProductID;
        public string VersionID;
        public string ClientID;
        public string OS;
        public string DetailedOS;
        public string Locale;
        public string SerialNumber;
        public string SDKVersionID;
        public Attribute[] Attributes;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class Attribute
    {
        public string Key;
        public string Value;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class CheckForUpdatesResponse
    {
        [XmlElement("SoftwareUpdateBundle")]
        public SoftwareUpdateBundle[] SoftwareUpdateBundle;
        public Attribute[] Attributes;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class SoftwareUpdateBundle
    {
        public string Name;
        [XmlElement("SoftwareUpdate")]
        public SoftwareUpdate[] SoftwareUpdate;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class SoftwareUpdate
    {
        public string ProductID;
        public string VersionID;
        public string UpdateID;
        public string UpdateTypeID;
        public string FriendlyName;
        public string Description;
        public UpdateFile UpdateFile;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class UpdateFile
    {
        public string FileName;
        public long FileSize;
        public DownloadLink DownloadLink;
        public DownloadVerification DownloadVerification;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class DownloadLink
    {
        public string URI;
    }

    [XmlType(Namespace = UpdateServiceSoapNotKeepAlive2.Ns)]
    public class DownloadVerification
    {
        /// <summary>The signer's X.509 certificate, base64 DER.</summary>
        public string Signature;
    }
}
