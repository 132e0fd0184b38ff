/*
 * Base for resources whose service response is a signed XML block. LoadFrom normalises the block
 * to Base64, stores it in RawCache and calls DecodedCacheSignatureIsValid; on false it empties
 * RawCache, so DecodedCache and the parsed views built on it see no data. The check first uses
 * BouncyCastle to confirm that the certificate embedded in the signature's KeyInfo was signed by
 * the configured client signing certificate. It then checks the XML-DSig signature with that
 * embedded certificate. LoadFromFile and SaveToFile read and write the Base64 form.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Text;
using PelvaNia.CE.SLS.Client.Exceptions;
using System.Security.Cryptography.X509Certificates;
using System.Xml;
using System.IO;
using System.Security.Cryptography.Xml;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Digests;
using Org.BouncyCastle.Crypto.Encodings;
using Org.BouncyCastle.Crypto.Engines;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Crypto.Signers;
using Org.BouncyCastle.X509;
using Org.BouncyCastle.Security;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Math;
using System.Text.RegularExpressions;
using System.Security.Cryptography;
using PelvaNia.CE.SLS.Client.Utilities;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal abstract class SignedXmlResource : SLSResource
    {
        //Constructors
        //============
        internal SignedXmlResource(SLSClient clientContext)
            : base(clientContext)
        {
        }


        /// <summary>
        /// Holds Base64 text: the verified block, an empty string after a failed check, or null
        /// before any load.
        /// </summary>
        public string RawCache { get; private set; }
        /// <summary>
        /// Recomputed on every read as Base64, then bytes, then a UTF-8 string; an empty RawCache
        /// decodes to an empty string.
        /// </summary>
        public string DecodedCache { get { return Encoding.UTF8.GetString(Convert.FromBase64String(RawCache)); } }

        /// <summary>
        /// Malformed XML, a missing Signature element or a missing KeyInfo/X509Data/X509Certificate
        /// path throws from the code before the try blocks, and LoadFrom logs and rethrows that
        /// exception.
        /// </summary>
        protected bool DecodedCacheSignatureIsValid()
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.PreserveWhitespace = false;
            xmlDoc.LoadXml(DecodedCache);

            // Create a new SignedXml object and pass it the XML document
            // class to use.
            SignedXml signedXml = new SignedXml(xmlDoc);

            // Find the "Signature" node.
            XmlElement xmlSignature = (XmlElement)xmlDoc.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)[0];

            //load the signature
            signedXml.LoadXml(xmlSignature);

            //locate the security signature in the message
            XmlElement publicCertificateElement = xmlSignature["KeyInfo"]["X509Data"]["X509Certificate"];

            //convert BASE64 string to certificate object
            X509Certificate2 cert1 = new X509Certificate2(Convert.FromBase64String(publicCertificateElement.InnerText));

            X509Certificate2 clientSigningCertificate = null;

            //setup certificate chain policy
            X509ChainPolicy chainPolicy = new X509ChainPolicy();
            chainPolicy.RevocationMode = X509RevocationMode.Online;

            // A single configured certificate takes precedence. Otherwise the last entry of the
            // collection is the signer, e.g. index 2 of a three-certificate collection.
            if (ClientContext.Settings.ClientSigningCertificate == null)
            {
                chainPolicy.ExtraStore.AddRange(ClientContext.Settings.ClientSigningCertificateCollection);
                clientSigningCertificate = ClientContext.Settings.ClientSigningCertificateCollection[ClientContext.Settings.ClientSigningCertificateCollection.Count - 1];
            }
            else
            {
                chainPolicy.ExtraStore.Add(ClientContext.Settings.ClientSigningCertificate);
                clientSigningCertificate = ClientContext.Settings.ClientSigningCertificate;
            }
            chainPolicy.VerificationFlags = X509VerificationFlags.AllowUnknownCertificateAuthority | X509VerificationFlags.IgnoreEndRevocationUnknown;
            X509Chain chain = new X509Chain(false);
            chain.ChainPolicy = chainPolicy;

            var certificateParser = new X509CertificateParser();
            // Both certificates are reparsed from their raw DER bytes so that BouncyCastle's
            // Verify can check the embedded certificate's signature.
            Org.BouncyCastle.X509.X509Certificate clientSigningCertificateBC = certificateParser.ReadCertificate(clientSigningCertificate.RawData);
            Org.BouncyCastle.X509.X509Certificate cert1BC = certificateParser.ReadCertificate(cert1.RawData);

            //validate cert
            try
            {
                // Throws when the embedded certificate was not signed by the signer's public key;
                // that case is logged and returns false.
                cert1BC.Verify(clientSigningCertificateBC.GetPublicKey());
            }
            catch (Exception ex)
            {
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, Utilities.ExceptionExtensions.GenerateDiagnosticMessage(ex, true));
                return false;
            }

            //attempt to validate the security signature
            bool isSignatureValid = false;
            try
            {
                // With verifySignatureOnly set to true, only the XML signature is checked against
                // cert1's public key; the certificate itself is not validated here.
                isSignatureValid = signedXml.CheckSignature(cert1, true);
                if (!isSignatureValid)
                    ClientContext.LoggingInternal.LogEvent(TraceEventType.Warning, 0, "Xml signature is not valid. : " + xmlSignature.InnerText);
            }
            catch (Exception ex)
            {
                // An exception while checking the signature is treated as an invalid signature
                // rather than passed to the caller.
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Warning, 0, "Xml signature is not valid: " + xmlSignature.InnerText);
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, Utilities.ExceptionExtensions.GenerateDiagnosticMessage(ex, true));
                return false;
            }

            return isSignatureValid;
        }


        /// <summary>
        /// Input may be Base64 text or raw XML; the stored form is always Base64.
        /// </summary>
        public void LoadFrom(string signedXmlBlock)
        {
            // At least one of the single certificate or the certificate collection must be
            // configured before anything is cached.
            if (ClientContext.Settings.ClientSigningCertificate == null && ClientContext.Settings.ClientSigningCertificateCollection == null)
                throw new Exceptions.ClientCertificateException("Client Signing Certificate is required");

            // Whitespace-only input is rejected as well as empty input.
            if (string.IsNullOrEmpty(signedXmlBlock.Trim()))
                throw new ArgumentException("signedXmlBlock cannot be null or empty", "signedXmlBlock");

            //Remove whitespaces from beginning and end
            string strToPrepare = signedXmlBlock.Trim();

            // Input counts as Base64 when its trimmed length is a multiple of 4 and it uses only
            // the Base64 alphabet with up to three trailing '='. Otherwise the raw text is UTF-8
            // encoded, so "<a/>" (length 4, but '<' fails the pattern) becomes "PGEvPg==".
            if (strToPrepare.Length % 4 != 0 || !Regex.IsMatch(strToPrepare, @"^[a-zA-Z0-9\+/]*={0,3}$", RegexOptions.None))
            {
                Byte[] decodedBytes = Encoding.UTF8.GetBytes(signedXmlBlock);
                signedXmlBlock = Convert.ToBase64String(decodedBytes);
            }

            try
            {
                // RawCache is set before the check because DecodedCacheSignatureIsValid reads the
                // block through DecodedCache; on failure it becomes an empty string, not null.
                RawCache = signedXmlBlock;
                if (!DecodedCacheSignatureIsValid()) RawCache = string.Empty;
            }
            catch (Exception)
            {
                // The trimmed input is logged before the original exception is rethrown unchanged.
                ClientContext.LoggingInternal.LogEvent(TraceEventType.Error, 0, "Original XmlBlock: " + strToPrepare);
                throw;
            }
        }


        /// <summary>
        /// The file's text goes through the same normalisation and signature check as any other
        /// input, so a file written by SaveToFile loads again.
        /// </summary>
        public void LoadFromFile(string fileName)
        {
            string xmlBlock = string.Empty;
            xmlBlock = File.ReadAllText(fileName);
            this.LoadFrom(xmlBlock);
        }


        /// <summary>
        /// Nothing is written before a load, because RawCache is null then; after a failed check an
        /// empty file is written.
        /// </summary>
        public void SaveToFile(string fileName)
        {
            if (RawCache != null)
                File.WriteAllText(fileName, RawCache);
        }
    }
}
