using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Security;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using Lorvovia.BankingCloud;
using Lorvovia.BankingCloud.Common;
using Xunit;

public class ManagerTests : IDisposable
{
    readonly HttpListener _listener = new HttpListener();
    readonly List<string> _requests = new List<string>();
    readonly string _url;
    string _status = "active";

    public ManagerTests()
    {
        var probe = new TcpListener(IPAddress.Loopback, 0);
        probe.Start();
        int port = ((IPEndPoint)probe.LocalEndpoint).Port;
        probe.Stop();
        _url = "http://127.0.0.1:" + port + "/api/v1";
        _listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        _listener.Start();
        new Thread(Serve) { IsBackground = true }.Start();
        // The setting beside the library points the manager's client at the loopback service.
        new Settings(Password("s3cret"), "machine-entropy").WriteValue("ApiServiceUrl", _url);
    }

    public void Dispose()
    {
        _listener.Close();
        File.Delete(typeof(Settings).Assembly.Location + ".config");
    }

    // The bank feed service: account b1 of company c1 holds transactions 1 to 3.
    void Serve()
    {
        while (_listener.IsListening)
        {
            HttpListenerContext ctx;
            try { ctx = _listener.GetContext(); } catch { return; }
            var path = ctx.Request.Url.AbsolutePath;
            lock (_requests) _requests.Add(ctx.Request.Headers["Authorization"] + " " + path + ctx.Request.Url.Query);
            string body;
            if (path == "/api/v1/organisations/org1/companies/c1/bankAccounts/b1")
                body = "{\"bankAccountId\":\"b1\",\"dataProvider\":\"direct\",\"status\":\"" + _status + "\"}";
            else if (path == "/api/v1/organisations/org1/companies/c1/bankAccounts/b1/transactions")
            {
                int start = int.Parse(ctx.Request.QueryString["startIndex"]), end = int.Parse(ctx.Request.QueryString["endIndex"]);
                var items = Enumerable.Range(start, end - start).Where(i => i <= 3).Select(i => "{\"transactionId\":" + i + ",\"amount\":" + (i * 10) + "}");
                body = "{\"bankTransactionList\":{\"transactions\":[" + string.Join(",", items) + "],\"next\":" + (end <= 3 ? "\"more\"" : "null") + "}}";
            }
            else { ctx.Response.StatusCode = 404; body = "no such account"; }
            byte[] bytes = Encoding.UTF8.GetBytes(body);
            ctx.Response.ContentType = "application/json";
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length);
            ctx.Response.Close();
        }
    }

    // The host's part: a manager and an account set up.
    (Manager, Sage.BankingCloud.Common.BusinessLogic.DefaultAppInfo, Sage.BankingCloud.Common.BusinessLogic.DefaultBankCloudCrudManager) Setup(string accountId = "b1")
    {
        var manager = new Manager { Token = "token-1", BatchSize = 2 };
        var auth = manager.GenerateAuth("SN-100", "CUST-7", "admin@example.com");
        auth.OrgID = "org1";
        auth.CompanyID = "c1";
        auth.BankAccountID = accountId;
        var crud = Manager.GenerateCrudManager(auth, manager.GenerateCompanyInfo("Acme", "30301", "admin"));
        return (manager, manager.GenerateAppInfo(new IntPtr(1)), crud);
    }

    [Fact]
    public void DownloadBankTransactions_FetchesTwoBatches_WithTheStoredToken()
    {
        var (manager, appInfo, crud) = Setup();

        var first = manager.DownloadBankTransactions(appInfo, crud, "");
        Assert.Equal(new[] { 1, 2 }, first.Transactions.Select(t => t.transactionId));
        Assert.False(first.TransactionEof);
        Assert.Equal("2", first.LastTransactionId);

        var second = manager.DownloadBankTransactions(appInfo, crud, first.LastTransactionId);
        Assert.Equal(new[] { 3 }, second.Transactions.Select(t => t.transactionId));
        Assert.True(second.TransactionEof);
        Assert.Equal("b1", second.Account.bankAccountId);

        Assert.Contains("Bearer token-1 /api/v1/organisations/org1/companies/c1/bankAccounts/b1/transactions?startIndex=1&endIndex=3", _requests);
        Assert.Contains("Bearer token-1 /api/v1/organisations/org1/companies/c1/bankAccounts/b1/transactions?startIndex=3&endIndex=5", _requests);
        Assert.Equal("org1", manager.OrganizationId);
    }

    [Fact]
    public void DownloadBankTransactions_OfAPendingAccount_ReturnsNothingYet()
    {
        _status = "Pending";
        var (manager, appInfo, crud) = Setup();
        var result = manager.DownloadBankTransactions(appInfo, crud, "7");
        Assert.Empty(result.Transactions);
        Assert.True(result.TransactionEof);
        Assert.DoesNotContain(_requests, r => r.Contains("/transactions"));
    }

    [Fact]
    public void DownloadBankTransactions_OfAnUnknownAccount_ThrowsTheServiceError()
    {
        var (manager, appInfo, crud) = Setup("b9");
        Assert.Contains("404", Assert.Throws<HttpRequestException>(() => manager.DownloadBankTransactions(appInfo, crud, "")).Message);
    }

    [Fact]
    public void Settings_StoreSecureValuesEncrypted_AndReadThemBack()
    {
        var file = typeof(Settings).Assembly.Location + ".config";
        File.Delete(file);
        try
        {
            var settings = new Settings(Password("s3cret"), "machine-entropy");
            settings.WriteSecureValue("Token", "token-1");
            settings.WriteValue("Environment", "preprod");
            settings.WriteValue("BatchSize", 50);
            Assert.DoesNotContain("token-1", File.ReadAllText(file));

            var again = new Settings(Password("s3cret"), "machine-entropy");
            Assert.Equal("token-1", again.ReadSecureValue("Token", ""));
            Assert.Equal(Environments.PreProd, again.ReadValue("Environment", Environments.Qa));
            Assert.Equal(50, again.ReadValue("BatchSize", 100));
            Assert.Equal("none", again.ReadSecureValue("Organization", "none"));
            Assert.ThrowsAny<CryptographicException>(() => new Settings(Password("wrong"), "machine-entropy").ReadSecureValue("Token", ""));
        }
        finally
        {
            File.Delete(file);
        }
    }

    static SecureString Password(string text)
    {
        var password = new SecureString();
        foreach (var c in text) password.AppendChar(c);
        return password;
    }
}
