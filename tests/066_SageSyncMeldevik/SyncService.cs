using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Xml.Linq;

/// <summary>
/// The sync web service on loopback: HTTPS on a self-signed certificate that only this test's
/// client trusts, answering each SOAP action with the operation's ReturnValues (Data and
/// ResultInfo text). Handle gets the operation name and its body parameters and gives back
/// Data plus ResultInfo XML.
/// </summary>
sealed class SyncService : IDisposable
{
    static readonly XNamespace S = "http://schemas.xmlsoap.org/soap/envelope/", T = "http://tempuri.org/";
    readonly X509Certificate2 cert = new X509Certificate2(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "loopback.pfx"), "loopback");
    readonly TcpListener tcp = new TcpListener(IPAddress.Loopback, 0);
    readonly Func<string, Dictionary<string, string>, Tuple<string, string>> handle;
    public readonly List<string> Calls = new List<string>();

    public SyncService(Func<string, Dictionary<string, string>, Tuple<string, string>> handle)
    {
        this.handle = handle;
        ServicePointManager.ServerCertificateValidationCallback = (s, c, ch, e) => c.GetCertHashString() == cert.GetCertHashString();
        tcp.Start();
        new Thread(Serve) { IsBackground = true }.Start();
    }

    public string Url => "https://127.0.0.1:" + ((IPEndPoint)tcp.LocalEndpoint).Port + "/DataSync.asmx";

    public static string Result(int status, string error = null) =>
        "<ResultInfo><Status>" + status + "</Status><Severity>" + (status == 0 ? 0 : 2) + "</Severity>" +
        (error == null ? "" : "<Errors><Error><ErrorId>1</ErrorId><ErrorDescription>" + error + "</ErrorDescription><Source>Server</Source></Error></Errors>") +
        "</ResultInfo>";

    void Serve()
    {
        while (true)
        {
            TcpClient client;
            try { client = tcp.AcceptTcpClient(); } catch { return; }
            using (client)
            using (var ssl = new SslStream(client.GetStream()))
            {
                try
                {
                    ssl.AuthenticateAsServer(cert, false, SslProtocols.Tls12, false);
                    Answer(ssl);
                }
                catch (Exception) { }
            }
        }
    }

    void Answer(Stream http)
    {
        var headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        for (var line = ReadLine(http); line.Length > 0; line = ReadLine(http))
            if (line.Contains(":")) headers[line.Substring(0, line.IndexOf(':'))] = line.Substring(line.IndexOf(':') + 1).Trim();
        if (headers.ContainsKey("Expect")) Write(http, "HTTP/1.1 100 Continue\r\n\r\n");
        var body = new MemoryStream();
        if (headers.TryGetValue("Content-Length", out var length)) Copy(http, body, int.Parse(length));
        else for (int n; (n = Convert.ToInt32(ReadLine(http), 16)) > 0; ReadLine(http)) Copy(http, body, n);

        var op = headers["SOAPAction"].Trim('"').Split('/').Last();
        var args = XDocument.Load(new MemoryStream(body.ToArray())).Descendants(T + op).Single()
            .Elements().ToDictionary(e => e.Name.LocalName, e => e.Value);
        lock (Calls) Calls.Add(op);
        var answer = handle(op, args);
        var reply = new XElement(S + "Envelope", new XElement(S + "Body", new XElement(T + (op + "Response"),
            new XElement(T + (op + "Result"), new XElement(T + "Data", answer.Item1), new XElement(T + "ResultInfo", answer.Item2))))).ToString(SaveOptions.DisableFormatting);
        var bytes = Encoding.UTF8.GetBytes(reply);
        Write(http, "HTTP/1.1 200 OK\r\nContent-Type: text/xml; charset=utf-8\r\nConnection: close\r\nContent-Length: " + bytes.Length + "\r\n\r\n");
        http.Write(bytes, 0, bytes.Length);
    }

    static string ReadLine(Stream s)
    {
        var sb = new StringBuilder();
        for (int b; (b = s.ReadByte()) >= 0 && b != '\n';) if (b != '\r') sb.Append((char)b);
        return sb.ToString();
    }

    static void Copy(Stream from, Stream to, int count)
    {
        var buffer = new byte[count];
        for (int read = 0, n; read < count; read += n)
        {
            if ((n = from.Read(buffer, read, count - read)) == 0) throw new IOException();
        }
        to.Write(buffer, 0, count);
    }

    static void Write(Stream s, string text) { var b = Encoding.ASCII.GetBytes(text); s.Write(b, 0, b.Length); }

    public void Dispose() { tcp.Stop(); }
}
