using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security.Cryptography.X509Certificates;
using System.Security.Cryptography.Xml;
using System.Text;
using System.Web.Services.Protocols;
using System.Xml;
using Org.BouncyCastle.Asn1.X509;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Generators;
using Org.BouncyCastle.Crypto.Operators;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Math;
using Org.BouncyCastle.Security;
using X509Certificate = Org.BouncyCastle.X509.X509Certificate;
using PelvaNia.CE.SLS.Client.Exceptions;
using Xunit;

namespace PelvaNia.CE.SLS.Client.Tests
{
    public class SLSClientTests : IDisposable
    {
        private readonly LicenceServiceRefusing service = new LicenceServiceRefusing();
        private readonly ISLSClient client;

        public SLSClientTests() { client = new SLSClientFactory().CreateClient(service.Url); }
        public void Dispose() { client.Dispose(); service.Dispose(); }

        [Fact]
        public void SessionIsRefusedByTheServiceAndLaterCallsStopAtTheMissingSession()
        {
            var log = new List<string>();
            client.Logging.RaiseLogEvent += (s, e) => log.Add(e.TraceEventType + " " + e.Message);
            var ex = Assert.Throws<VerificationMismatchException>(() => client.Session.Open("SRC", 3, "C100", "SN-1", null, "en-GB"));
            Assert.Equal(404, ex.ErrorCode);
            Assert.Contains("<SerialNumber>SN-1</SerialNumber>", service.LastRequest);
            Assert.Equal(1, service.Requests);
            Assert.Null(client.Session.Id);
            Assert.False(client.LicenseServiceEndpoint.VerifyClientAuthorization());
            Assert.Contains(log, l => l.StartsWith("Error An exception occurred attempting SLSSession.Open"));
            Assert.Throws<UnknownSessionIDException>(() => client.LicenseInfringement.Notify("SN-1", "I1", "two installs", "SW", "1.0"));
        }

        [Theory]
        [InlineData("Customer account locked", typeof(CustomerAccountLockedException), 423)]
        [InlineData("Service Unavailable", typeof(MaintenanceFaultException), 503)]
        [InlineData("Unknown source version", typeof(UnknownSourceVersionException), 408)]
        [InlineData("nothing the client knows", typeof(GeneralException), 500)]
        public void FaultsBecomeTypedExceptionsWithoutRetry(string fault, Type expected, int code)
        {
            service.Fault = fault;
            var ex = (SLSException)Assert.Throws(expected, () => client.Session.Open("SRC", 3, "C100", null,
                new List<KeyValuePair<string, string>> { new KeyValuePair<string, string>("SAGE.POSTCODE", "AB1 2CD") }));
            Assert.Equal(code, ex.ErrorCode);
            Assert.Equal(1, service.Requests);
        }

        [Fact]
        public void OpenChecksItsArgumentsBeforeAskingTheService()
        {
            Assert.Throws<UnknownSourceIDException>(() => client.Session.Open("", 1, "C100", "SN"));
            Assert.Throws<VerificationMismatchException>(() => client.Session.Open("SRC", 1, "", "SN"));
            Assert.Throws<VerificationMismatchException>(() => client.Session.Open("SRC", 1, "C100", null,
                new List<KeyValuePair<string, string>> { new KeyValuePair<string, string>("city", "x") }));
            Assert.Equal(0, service.Requests);
        }

        [Fact]
        public void OnlyAConnectionFailureIsRetried()
        {
            var strategy = new SLSClientFactory().CreateErrorDetectionStrategy();
            Assert.True(strategy.IsTransient(new WebException("down", WebExceptionStatus.ConnectFailure)));
            Assert.False(strategy.IsTransient(new SoapException("Customer account locked", SoapException.ServerFaultCode)));
        }

        private static (X509Certificate cert, AsymmetricKeyParameter key) Certificate(string name, AsymmetricKeyParameter issuerKey, AsymmetricCipherKeyPair pair)
        {
            var cg = new Org.BouncyCastle.X509.X509V3CertificateGenerator();
            cg.SetSerialNumber(BigInteger.ValueOf(DateTime.Now.Ticks));
            cg.SetIssuerDN(new X509Name("CN=Signing"));
            cg.SetSubjectDN(new X509Name("CN=" + name));
            cg.SetNotBefore(DateTime.UtcNow.AddDays(-1));
            cg.SetNotAfter(DateTime.UtcNow.AddDays(1));
            cg.SetPublicKey(pair.Public);
            return (cg.Generate(new Asn1SignatureFactory("SHA256WITHRSA", issuerKey ?? pair.Private)), pair.Private);
        }

        private static AsymmetricCipherKeyPair Keys()
        {
            var gen = new RsaKeyPairGenerator();
            gen.Init(new KeyGenerationParameters(new SecureRandom(), 1024));
            return gen.GenerateKeyPair();
        }

        private static string SignedEntitlement(X509Certificate signer, AsymmetricKeyParameter key, string serial)
        {
            var doc = new XmlDocument();
            doc.LoadXml("<SignedEntitlement><Entitlement><CustomerID>C100</CustomerID><SerialNumber>" + serial + "</SerialNumber>" +
                "<ExpiryDate>2030-01-31T00:00:00</ExpiryDate><Properties><Property><Name>seats</Name><Value>5</Value></Property></Properties></Entitlement></SignedEntitlement>");
            var signed = new SignedXml(doc) { SigningKey = DotNetUtilities.ToRSA((RsaPrivateCrtKeyParameters)key) };
            var reference = new Reference("");
            reference.AddTransform(new XmlDsigEnvelopedSignatureTransform());
            signed.AddReference(reference);
            signed.KeyInfo = new KeyInfo();
            signed.KeyInfo.AddClause(new KeyInfoX509Data(new X509Certificate2(signer.GetEncoded())));
            signed.ComputeSignature();
            doc.DocumentElement.AppendChild(doc.ImportNode(signed.GetXml(), true));
            return doc.OuterXml;
        }

        [Fact]
        public void EntitlementIsTakenOnlyWhenSignedUnderTheSigningCertificate()
        {
            Assert.Throws<ClientCertificateException>(() => client.SignedEntitlement.LoadFrom("<x/>"));

            AsymmetricCipherKeyPair root = Keys(), leaf = Keys(), stranger = Keys();
            client.Settings.ClientSigningCertificate = new X509Certificate2(Certificate("Signing", null, root).cert.GetEncoded());
            var (leafCert, leafKey) = Certificate("Entitlements", root.Private, leaf);

            string xml = SignedEntitlement(leafCert, leafKey, "SN-1");
            client.SignedEntitlement.LoadFrom(xml);
            Assert.Equal("SN-1", client.SignedEntitlement.ParsedCache.SerialNumber);
            Assert.Equal("5", client.SignedEntitlement.ParsedCache.Properties[0].Value);

            string file = Path.GetTempFileName();
            try
            {
                client.SignedEntitlement.SaveToFile(file);
                client.SignedEntitlement.LoadFromFile(file);
                Assert.Equal("SN-1", client.SignedEntitlement.ParsedCache.SerialNumber);
            }
            finally { File.Delete(file); }

            client.SignedEntitlement.LoadFrom(xml.Replace("SN-1", "SN-9"));
            Assert.Equal("", client.SignedEntitlement.RawCache);
            Assert.Null(client.SignedEntitlement.ParsedCache);

            var (otherCert, otherKey) = Certificate("Entitlements", stranger.Private, leaf);
            client.SignedEntitlement.LoadFrom(Convert.ToBase64String(Encoding.UTF8.GetBytes(SignedEntitlement(otherCert, otherKey, "SN-1"))));
            Assert.Null(client.SignedEntitlement.ParsedCache);
        }
    }
}
