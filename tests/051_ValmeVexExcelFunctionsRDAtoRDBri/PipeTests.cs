using System;
using System.IO.Pipes;
using System.Threading.Tasks;
using ValmeVex.ExcelFunctions.RDAtoRDBridge;
using Xunit;

public class PipeTests
{
    const string RDA_PIPE = "RDASERVER_17e133d4-4395-4a13-9435-b6b5b1af061d_";

    [Fact]
    public void RequestParametersAndResponseCrossAPipe()
    {
        string name = "valmevex-test-" + Guid.NewGuid().ToString("N");
        using (var server = new NamedPipeServerStream(name, PipeDirection.InOut, 1, PipeTransmissionMode.Byte))
        using (var client = new NamedPipeClientStream(name))
        {
            Task connected = server.WaitForConnectionAsync();
            client.Connect(2000);
            connected.Wait();

            string body = Request.MakeParamsString("Sales é", "", "-1");
            byte[] frame = Protocol.MakeRequestMessage(Request.RequestTypes.GetAccountsForLink, body);
            client.Write(frame, 0, frame.Length);
            Request request = Protocol.GetRequest(server);
            Assert.Equal(Request.RequestTypes.GetAccountsForLink, request.RequestType);
            Assert.Equal(new[] { "Sales é", "", "-1" }, Request.GetParamsFromString(request.Data));

            byte[] reply = Protocol.MakeResponseMessage(Response.ResponseTypes.FAIL, "no such link");
            server.Write(reply, 0, reply.Length);
            Response response = Protocol.GetResponse(client);
            Assert.Equal(Response.ResponseTypes.FAIL, response.ResponseType);
            Assert.Equal("no such link", response.Data);

            // A header that arrives in pieces is read whole.
            frame = Protocol.MakeRequestMessage(Request.RequestTypes.GetConfigFileText, "GETCONFIGFILETEXT");
            Task<Request> read = Task.Run(() => Protocol.GetRequest(server));
            client.Write(frame, 0, 2);
            client.Flush();
            System.Threading.Thread.Sleep(200);
            client.Write(frame, 2, frame.Length - 2);
            Assert.True(read.Wait(5000));
            Assert.Equal(Request.RequestTypes.GetConfigFileText, read.Result.RequestType);
            Assert.Equal("GETCONFIGFILETEXT", read.Result.Data);
        }
    }

    [Fact]
    public void LeadingEmptyParametersKeepTheirPlace()
    {
        Assert.Equal(new[] { "", "Sales", "-1" }, Request.GetParamsFromString(Request.MakeParamsString("", "Sales", "-1")));
        Assert.Equal(new[] { "", "Layout" }, RDAToRDRequest.GetParamsFromString(RDAToRDRequest.MakeParamsString("", "Layout")));
    }

    [Fact]
    public void EmptyParameterStringGivesNoParameters()
    {
        Assert.Empty(Request.GetParamsFromString(""));
        Assert.Equal(8, Protocol.MakeRequestMessage(Request.RequestTypes.ShowTaskPane, null).Length);
    }

    [Fact]
    public void ClientWithoutServerReturnsNullAndKeepsTheTimeout()
    {
        var client = new RDAIPCClient(int.MaxValue - 7);
        Assert.Null(client.ExecuteXMLQuery("<q/>"));
        Assert.IsType<TimeoutException>(client.Error);
    }

    [Fact]
    public void ClientConnectsToTheAddInPipeOfTheGivenProcess()
    {
        int pid = 424242;
        bool messageMode = true;
        NamedPipeServerStream server;
        try { server = new NamedPipeServerStream(RDA_PIPE + pid, PipeDirection.InOut, 1, PipeTransmissionMode.Message); }
        catch (PlatformNotSupportedException)
        {
            // Mono on Linux has byte pipes only.
            messageMode = false;
            server = new NamedPipeServerStream(RDA_PIPE + pid, PipeDirection.InOut, 1, PipeTransmissionMode.Byte);
        }
        using (server)
        {
            Task<Request> served = Task.Run(() =>
            {
                server.WaitForConnection();
                Request request = Protocol.GetRequest(server);
                byte[] reply = Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, "<config/>");
                server.Write(reply, 0, reply.Length);
                return request;
            });
            string text = null;
            Exception error = Record.Exception(() => text = new RDAIPCClient(pid).GetRDAConfigText());
            if (messageMode)
            {
                Assert.Null(error);
                Assert.Equal("<config/>", text);
                Assert.Equal(Request.RequestTypes.GetConfigFileText, served.Result.RequestType);
            }
            else
            {
                // The client connects, then asks for message read mode, which Mono refuses.
                Assert.IsType<PlatformNotSupportedException>(error);
            }
        }
    }
}
