using System;
using System.IO.Pipes;
using System.Threading.Tasks;
using FenlaVan;
using Xunit;

public class PipeTests
{
    static string NewPipeName() { return "fenlavan-test-" + Guid.NewGuid().ToString("N"); }

    [Fact]
    public void Frames_CarryLengthCodeAndUtf8Body()
    {
        Assert.Equal(new byte[] { 2, 0, 0, 0, 3, 0, 0, 0, 0xC3, 0xA9 },
            Protocol.MakeRequestMessage(Request.RequestTypes.Settings, "é"));
        Assert.Equal(new byte[] { 0, 0, 0, 0, 2, 0, 0, 0 },
            Protocol.MakeResponseMessage(Response.ResponseTypes.FAIL, ""));
    }

    [Fact]
    public void RequestAndResponse_CrossAPipeFrameByFrame()
    {
        string name = NewPipeName();
        string longBody = new string('x', 10000) + "é";
        using (var server = new NamedPipeServerStream(name, PipeDirection.InOut, 1, PipeTransmissionMode.Byte))
        using (var client = new NamedPipeClientStream(name))
        {
            Task connected = server.WaitForConnectionAsync();
            client.Connect(5000);
            connected.Wait(5000);

            // Two requests back to back: each read takes its own frame and no more.
            byte[] first = Protocol.MakeRequestMessage(Request.RequestTypes.RefreshAll, longBody);
            byte[] second = Protocol.MakeRequestMessage(Request.RequestTypes.SaveToX3, " ");
            client.Write(first, 0, first.Length);
            client.Write(second, 0, second.Length);

            Request r1 = Protocol.GetRequest(server);
            Request r2 = Protocol.GetRequest(server);
            Assert.Equal(Request.RequestTypes.RefreshAll, r1.RequestType);
            Assert.Equal(longBody, r1.Data);
            Assert.Equal(Request.RequestTypes.SaveToX3, r2.RequestType);

            byte[] reply = Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, "saved");
            server.Write(reply, 0, reply.Length);
            Response response = Protocol.GetResponse(client);
            Assert.Equal(Response.ResponseTypes.SUCCESS, response.ResponseType);
            Assert.Equal("saved", response.Data);
        }
    }

    [Fact]
    public void ResponseHeaderArrivingInPieces_IsReadWhole()
    {
        string name = NewPipeName();
        using (var server = new NamedPipeServerStream(name, PipeDirection.InOut, 1, PipeTransmissionMode.Byte))
        using (var client = new NamedPipeClientStream(name))
        {
            Task connected = server.WaitForConnectionAsync();
            client.Connect(5000);
            connected.Wait(5000);

            byte[] reply = Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, "saved");
            Task<Response> read = Task.Run(() => Protocol.GetResponse(client));
            server.Write(reply, 0, 6);
            server.Flush();
            System.Threading.Thread.Sleep(200);
            server.Write(reply, 6, reply.Length - 6);
            Assert.True(read.Wait(5000));
            Assert.Equal(Response.ResponseTypes.SUCCESS, read.Result.ResponseType);
            Assert.Equal("saved", read.Result.Data);
        }
    }

    [Fact]
    public void Client_SendsItsCommandToThePipeServer()
    {
        string name = NewPipeName();
        bool messageMode = true;
        NamedPipeServerStream server;
        try
        {
            server = new NamedPipeServerStream(name, PipeDirection.InOut, 1, PipeTransmissionMode.Message);
        }
        catch (PlatformNotSupportedException)
        {
            // Mono on Linux has byte pipes only.
            messageMode = false;
            server = new NamedPipeServerStream(name, PipeDirection.InOut, 1, PipeTransmissionMode.Byte);
        }
        using (server)
        {
            Task<Request> served = Task.Run(() =>
            {
                server.WaitForConnection();
                Request request = Protocol.GetRequest(server);
                byte[] reply = Protocol.MakeResponseMessage(Response.ResponseTypes.SUCCESS, " ");
                server.Write(reply, 0, reply.Length);
                return request;
            });

            Exception error = Record.Exception(() => new RDAddInIPCClient(name).X3RibbonLoaded());
            if (messageMode)
            {
                Assert.Null(error);
                Assert.True(served.Wait(5000));
                Assert.Equal(Request.RequestTypes.X3RibbonLoaded, served.Result.RequestType);
            }
            else
            {
                // The client connects, then asks for message read mode, which Mono refuses.
                Assert.IsType<PlatformNotSupportedException>(error);
            }
        }
    }
}
