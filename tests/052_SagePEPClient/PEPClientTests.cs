using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.Win32;
using Sage.PEP.Client;
using Xunit;

public class PEPClientTests : IDisposable
{
    readonly HttpListener _listener = new HttpListener();
    readonly List<string> _uploads = new List<string>();
    readonly string _url;
    readonly string _appId = "TestApp" + Guid.NewGuid().ToString("N");
    string _answer = "UPLOAD_OK";

    public PEPClientTests()
    {
        var probe = new TcpListener(IPAddress.Loopback, 0);
        probe.Start();
        int port = ((IPEndPoint)probe.LocalEndpoint).Port;
        probe.Stop();
        _url = "http://127.0.0.1:" + port + "/PEPWebService.asmx";
        _listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        _listener.Start();
        new Thread(Serve) { IsBackground = true }.Start();
        // The loopback service speaks plain http, which the machine switch allows.
        Registry.LocalMachine.CreateSubKey(@"SOFTWARE\PEP").SetValue("DisableSSL", 1, RegistryValueKind.DWord);
        Registry.LocalMachine.CreateSubKey(@"SOFTWARE\PEP\Applications");
    }

    public void Dispose()
    {
        _listener.Close();
        Registry.LocalMachine.OpenSubKey(@"SOFTWARE\PEP", true).DeleteValue("DisableSSL", false);
        Registry.LocalMachine.OpenSubKey(@"SOFTWARE\PEP\Applications", true).DeleteValue(_appId, false);
    }

    void Serve()
    {
        while (_listener.IsListening)
        {
            HttpListenerContext ctx;
            try { ctx = _listener.GetContext(); } catch { return; }
            var doc = new XmlDocument();
            using (var reader = new StreamReader(ctx.Request.InputStream)) doc.LoadXml(reader.ReadToEnd());
            XmlNode op = doc.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0].FirstChild;
            string result = "true";
            if (op.LocalName == "UploadData")
            {
                lock (_uploads) _uploads.Add(op.FirstChild.InnerText);
                result = _answer;
            }
            byte[] bytes = Encoding.UTF8.GetBytes("<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><" + op.LocalName + "Response xmlns=\"http://na.pep.services.example/\"><"
                + op.LocalName + "Result>" + result + "</" + op.LocalName + "Result></" + op.LocalName + "Response></soap:Body></soap:Envelope>");
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
            ctx.Response.Close();
        }
    }

    // A COM host makes the client by its ProgId.
    IPEPClient NewClient()
    {
        var client = (IPEPClient)Interaction.CreateObject("Sage.PEP.Client.PEPClient");
        client.SetApplicationID(_appId);
        client.SetURL(_url);
        client.SetEnvironmentCollection(false, false);
        return client;
    }

    [Fact]
    public void Upload_SendsThePreviewedXmlToTheService()
    {
        var client = NewClient();
        client.SetTag1("release 7");
        client.AddApplicationDataField("Invoices", "12");
        client.AddApplicationDataField("Reports", "3");
        string preview = client.PreviewUpload();

        Assert.Equal(UploadResponse.UPLOAD_OK, client.Upload());

        Assert.Equal(new[] { preview }, _uploads);
        var doc = new XmlDocument();
        doc.LoadXml(preview);
        Assert.Equal(_appId, doc.SelectSingleNode("/PEPData/ApplicationID").InnerText);
        Assert.Equal("release 7", doc.SelectSingleNode("/PEPData/Tag1").InnerText);
        Assert.Equal(Guid.Empty.ToString(), doc.SelectSingleNode("/PEPData/MachineID").InnerText);
        Assert.Equal(2, doc.SelectNodes("/PEPData/ApplicationData/ApplicationDataField").Count);
        Assert.Throws<DataLockedException>(() => client.SetTag2("late"));
    }

    [Fact]
    public void StopAnswer_SetsTheStopFlag_AndLaterUploadsAreRefused()
    {
        _answer = "UPLOAD_STOP_APP";
        var client = NewClient();
        Assert.False(client.IsPEPStopped());

        Assert.Equal(UploadResponse.UPLOAD_STOP_APP, client.Upload());
        Assert.True(client.IsPEPStopped());

        client.Reset();
        Assert.Equal(UploadResponse.UPLOAD_STOP_APP, client.Upload());
        Assert.Equal("", client.PreviewUpload());
        Assert.Single(_uploads);
    }

    [Fact]
    public void Upload_WithoutApplicationIdOrOverSize_IsRefusedBeforeSending()
    {
        var client = (IPEPClient)Interaction.CreateObject("Sage.PEP.Client.PEPClient");
        client.SetURL(_url);
        Assert.Throws<Sage.PEP.Client.InvalidDataException>(() => client.Upload());

        client = NewClient();
        client.SetDefaults(1, 0, 1000);
        client.AddApplicationDataField("Big", new string('x', 600));
        Assert.Equal("Data size exceeds maximum", Assert.Throws<Sage.PEP.Client.InvalidDataException>(() => client.Upload()).Message);
        Assert.Empty(_uploads);
    }

    [Fact]
    public void SetURL_RequiresHttpsUnlessTheMachineAllowsIt()
    {
        var client = NewClient();
        Registry.LocalMachine.OpenSubKey(@"SOFTWARE\PEP", true).DeleteValue("DisableSSL");
        Assert.Throws<Sage.PEP.Client.InvalidDataException>(() => client.SetURL(_url));
        client.SetURL("https://127.0.0.1/PEPWebService.asmx");
    }
}
