using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Xml.Serialization;
using Microsoft.VisualBasic;
using PelvaNia.Payroll.SyncClient;
using Sage.Sync.Meldevik.Helpers;
using Xunit;

public class SyncTests
{
    const string Token = "jwt-of-the-sign-in-page";
    // Payloads travel zlib-compressed in the driver's default encoding, as CompressionHelper does them.
    static readonly CompressionHelper Zip = new CompressionHelper(Encoding.GetEncoding("iso-8859-1"));

    static string Driver(string action, string type, string progId, string text) =>
        "<Driver><Action>" + action + "</Action><ProgId>" + progId + "</ProgId><Type>" + type + "</Type><Description>" + text + "</Description></Driver>";

    static string Prenotes(params string[] names)
    {
        var prenotes = names.Select(n => new EmployeePrenote.Prenote { TransactionGUID = Guid.NewGuid().ToString(), IndividualName = n }).ToArray();
        var xml = new StringWriter();
        new XmlSerializer(typeof(EmployeePrenote.Prenote[]), new XmlRootAttribute("XMLTransport")).Serialize(xml, prenotes);
        return xml.ToString();
    }

    /// <summary>
    /// The service's side of a sync: a plan of the given steps, prenotes to give, and what the
    /// client sends kept per type (ReceiveData with strIsConfirmation "1" under "confirm").
    /// </summary>
    static SyncService Service(string drivers, string prenotes, Dictionary<string, string> received)
    {
        return new SyncService((op, a) =>
        {
            if (a["strPassword"] != Token) return Tuple.Create("", SyncService.Result(1, "Authentication failure"));
            switch (op)
            {
                case "GetCompanyInfo": return Tuple.Create("<Company><CoId>77</CoId><ExternalCoId>" + a["strExternalCoId"] + "</ExternalCoId></Company>", SyncService.Result(0));
                case "InitializeSync": return Tuple.Create("<DriverInfo><SyncGuid>5e1d</SyncGuid><Drivers>" + drivers + "</Drivers></DriverInfo>", SyncService.Result(0));
                case "ProvideData": return Tuple.Create(Zip.Compress(prenotes), SyncService.Result(0));
                case "ReceiveData": received[a["strIsConfirmation"] == "1" ? "confirm" : a["strType"]] = Zip.Decompress(a["strIn"]); break;
                case "UpdateStatus": received["status"] = a["strStatus"]; break;
            }
            return Tuple.Create("", SyncService.Result(0));
        });
    }

    /// <summary>
    /// The COM face as a host makes it, signed in with the token the web sign-in page hands the
    /// dialog (its WebView2 browser needs the Windows-only WebView2Loader).
    /// </summary>
    static SyncDriver SignedIn(string url, string token = Token)
    {
        var client = (SyncDriver)Interaction.CreateObject("PelvaNia.Payroll.SyncClient.SyncDriver.2");
        typeof(SyncDriver).GetField("_SecurityToken", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).SetValue(client, token);
        client.URL = url;
        return client;
    }

    [Fact]
    public void ComDriver_SignedIn_TakesPrenotesAndGivesPaychecksAndTheirStatus()
    {
        COMLib.DataTypes.SyncData.Instance.GeneratePaycheckCount = 2;
        var received = new Dictionary<string, string>();
        var prenotes = Prenotes("Pat Q Sample", "Lee Other");
        using (var service = Service(
            Driver("1", "-21012", "Sage50Sync.SyncAdapter", "prenotes") +
            Driver("2", "-21014", "Sage300DirectDeposit.SyncAdapter", "paychecks") +
            Driver("2", "-21019", "MasBPS.SyncAdapter", "prenote status"), prenotes, received))
        {
            var client = SignedIn(service.Url);
            int steps = 0;
            client.SyncSteps += n => steps = n;

            Assert.True(client.GetCompanyInfo("EXT-1", "PR"));
            Assert.Contains("<CoId>77</CoId>", client.GetXML());
            Assert.True(client.Sync("77", "PR", "EXT-1", ""), client.GetResultInfoXML());

            Assert.Equal(3, steps);
            Assert.Equal(prenotes, received["confirm"]);
            var paychecks = (XMLTransport.XMLTransportClass)new XmlSerializer(typeof(XMLTransport.XMLTransportClass), new XmlRootAttribute("XMLTransport"))
                .Deserialize(new StringReader(received["-21014"]));
            Assert.Equal("Pat Q Sample", paychecks.__XMLTransport.__XMLTransport.__PRTransaction.Single().IndividualName);
            Assert.Equal(2, System.Xml.Linq.XDocument.Parse(received["-21014"]).Descendants("PRTransaction").Count());
            foreach (var guid in System.Text.RegularExpressions.Regex.Matches(prenotes, "<TransactionGUID>(.*?)</").Cast<System.Text.RegularExpressions.Match>())
                Assert.Contains("<TransactionGUID>" + guid.Groups[1].Value + "</TransactionGUID><SyncedWithPWA>Y</SyncedWithPWA>", received["-21019"]);
            Assert.Equal("-20151", received["status"]);
        }
    }

    [Theory]
    [InlineData(Token, true, 0)]
    [InlineData("wrong", false, 2)]
    public void PassportSignIn_ReportsTheServiceResult(string password, bool signedIn, int severity)
    {
        using (var service = Service("", "", null))
        {
            var driver = Sage.Sync.Meldevik.SyncDriverFactory.Create();
            driver.URL = service.Url;
            Assert.Equal(signedIn, driver.AuthenticatePassport("pat@example.com", password));
            Assert.Equal(severity, driver.GetSeverity());
        }
    }

    [Fact]
    public void ComDriver_FailingStep_ClosesTheSyncAsError()
    {
        var received = new Dictionary<string, string>();
        // -21015 passes the adapter's version check, but no processor takes it.
        using (var service = Service(Driver("2", "-21015", "Sage50Sync.SyncAdapter", "fees"), "", received))
        {
            var client = SignedIn(service.Url);
            Assert.False(client.Sync("77", "PR", "EXT-1", ""));
            Assert.Contains("Calling DataOut failed.", client.GetResultInfoXML());
            Assert.Equal("-20152", received["status"]);
        }
    }

    [Fact]
    public void ComDriver_RefusedToken_AsksForSignInAgain()
    {
        using (var service = Service("", "", null))
        {
            var client = SignedIn(service.Url, "expired");
            var ex = Assert.Throws<Exception>(() => client.GetCompanyInfo("EXT-1", "PR"));
            Assert.Equal("Authentication sync URL is not set.", ex.InnerException.Message);
            Assert.Equal(new[] { "GetCompanyInfo" }, service.Calls);
        }
    }

    [Fact]
    public void TimeOutSetByTheHost_ReachesTheServiceBinding()
    {
        var sync = new Sage.Sync.Meldevik.Implementations.Sync(Encoding.UTF8) { HTTPURL = "https://127.0.0.1/DataSync.asmx", WEBTIMEOUT = 45 };
        var client = (System.ServiceModel.ICommunicationObject)typeof(Sage.Sync.Meldevik.Implementations.Sync)
            .GetMethod("CreateEndpoint", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(sync, null);
        var binding = ((Sage.Sync.Meldevik.SNCEndpoint.DataSyncSoapClient)client).Endpoint.Binding;
        Assert.Equal(new[] { TimeSpan.FromSeconds(45), TimeSpan.FromSeconds(45) }, new[] { binding.SendTimeout, binding.ReceiveTimeout });
        Assert.Equal(45, sync.WEBTIMEOUT);
    }

    [Fact]
    public void ComDriver_WithoutSignInAddress_RefusesBeforeAnyDialog()
    {
        var client = (ISyncClient)Interaction.CreateObject("PelvaNia.Payroll.SyncClient.SyncDriver.2");
        var ex = Assert.Throws<Exception>(() => client.Authenticate());
        Assert.Equal("Authentication sync URL is not set.", ex.InnerException.Message);
    }
}
