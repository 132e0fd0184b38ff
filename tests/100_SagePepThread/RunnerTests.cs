using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Microsoft.VisualBasic;
using Microsoft.Win32;
using Sage.PEP.Client;
using Sage.Pep.Thread;
using Xunit;

public class RunnerTests : IDisposable
{
    readonly HttpListener _listener = new HttpListener();
    readonly ManualResetEvent _release = new ManualResetEvent(true);
    readonly string _url;
    readonly string _appId = "TestApp" + Guid.NewGuid().ToString("N");
    int _uploads;

    public RunnerTests()
    {
        var probe = new TcpListener(IPAddress.Loopback, 0);
        probe.Start();
        int port = ((IPEndPoint)probe.LocalEndpoint).Port;
        probe.Stop();
        _url = "http://127.0.0.1:" + port + "/PEPWebService.asmx";
        _listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        _listener.Start();
        new Thread(Serve) { IsBackground = true }.Start();
        Registry.LocalMachine.CreateSubKey(@"SOFTWARE\PEP").SetValue("DisableSSL", 1, RegistryValueKind.DWord);
        Registry.LocalMachine.CreateSubKey(@"SOFTWARE\PEP\Applications");
    }

    public void Dispose()
    {
        _release.Set();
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
            string op;
            using (var reader = new StreamReader(ctx.Request.InputStream)) op = reader.ReadToEnd().Contains("UploadData") ? "UploadData" : "TestConnectivity";
            if (op == "UploadData") Interlocked.Increment(ref _uploads);
            _release.WaitOne();
            byte[] bytes = Encoding.UTF8.GetBytes("<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\"><soap:Body><" + op + "Response xmlns=\"http://na.pep.services.example/\"><"
                + op + "Result>" + (op == "UploadData" ? "UPLOAD_OK" : "true") + "</" + op + "Result></" + op + "Response></soap:Body></soap:Envelope>");
            ctx.Response.ContentType = "text/xml; charset=utf-8";
            try { ctx.Response.OutputStream.Write(bytes, 0, bytes.Length); ctx.Response.Close(); } catch { }
        }
    }

    // A COM host makes both objects by name and hands the client to the runner.
    (IRunner, object) NewRunnerAndClient()
    {
        var client = (IPEPClient)Interaction.CreateObject("Sage.PEP.Client.PEPClient");
        client.SetApplicationID(_appId);
        client.SetURL(_url);
        client.SetEnvironmentCollection(false, false);
        client.AddApplicationDataField("Invoices", "12");
        client.AddApplicationDataField("Reports", "3");
        return ((IRunner)Interaction.CreateObject("Sage.Pep.Thread.Runner"), client);
    }

    [Fact]
    public void Upload_WithinTheTimeout_ReturnsTheServiceAnswer()
    {
        var (runner, client) = NewRunnerAndClient();
        Assert.Equal(UploadResponse.UPLOAD_OK, runner.Upload(client, 5000));
        Assert.Equal(1, _uploads);
    }

    [Fact]
    public void Upload_PastTheTimeout_IsReportedAndNotAwaited()
    {
        _release.Reset();
        var (runner, client) = NewRunnerAndClient();
        var ex = Assert.Throws<ApplicationException>(() => runner.Upload(client, 300));
        Assert.Equal("The PEP client operation did not complete within the specified time.", ex.Message);
    }

    [Fact]
    public void Upload_ThatTheClientRefuses_ReportsTheClientsText()
    {
        var client = (IPEPClient)Interaction.CreateObject("Sage.PEP.Client.PEPClient");
        client.SetApplicationID(_appId);
        var runner = (IRunner)Interaction.CreateObject("Sage.Pep.Thread.Runner");
        var ex = Assert.Throws<ApplicationException>(() => runner.Upload(client, 5000));
        Assert.Equal("No URL was specified.", ex.Message);
    }

    [Fact]
    public void Upload_OfSomethingThatIsNoClient_IsRefused()
    {
        var (runner, _) = NewRunnerAndClient();
        Assert.Throws<ArgumentNullException>(() => runner.Upload("client", 1000));
    }
}
