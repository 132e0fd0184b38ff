/*
 * Sends one-way notifications to a named pipe server, using a new connection for each call. Each
 * public method opens a fresh client stream on the stored pipe name and tries to connect for up to
 * 20 seconds. Only if connected does it send one request frame whose type code carries the
 * notification, wait for the reply frame and close the stream. A connect that times out makes the
 * call return without sending anything.
 */
using System;
using System.IO.Pipes;

namespace FenlaVan
{
    public class RDAddInIPCClient
    {
        /// <summary>
        /// Every frame body is this single space, so each request is 9 bytes and only the type code
        /// carries meaning.
        /// </summary>
        private const string PIPE_MESSAGE_TEXT = " ";

        private string _pipeName;

        public RDAddInIPCClient(string pipeName)
        {
            _pipeName = pipeName;
        }

        public void ConfirmDataDumpOnExcelComplete()
        {
            var pipeClient = new NamedPipeClientStream(_pipeName);
            Connect(pipeClient);
            if (pipeClient.IsConnected)
            {
                SendMessage(pipeClient, Request.RequestTypes.DataDumpOnExcelComplete, PIPE_MESSAGE_TEXT);
            }
        }

        public void ActionPanelVisible(bool IsVisible)
        {
            var pipeClient = new NamedPipeClientStream(_pipeName);
            Connect(pipeClient);
            if (pipeClient.IsConnected)
            {
                if (IsVisible)
                    SendMessage(pipeClient, Request.RequestTypes.ActionPanelVisible, PIPE_MESSAGE_TEXT);
                else
                    SendMessage(pipeClient, Request.RequestTypes.ActionPanelHidden, PIPE_MESSAGE_TEXT);
            }
        }

        public void X3RibbonLoaded()
        {
            var pipeClient = new NamedPipeClientStream(_pipeName);
            Connect(pipeClient);
            if (pipeClient.IsConnected)
            {
                SendMessage(pipeClient, Request.RequestTypes.X3RibbonLoaded, PIPE_MESSAGE_TEXT);
            }
        }

        public void EnableDisableSaveToX3(object enable)
        {
            var pipeClient = new NamedPipeClientStream(_pipeName);
            Connect(pipeClient);
            if (pipeClient.IsConnected)
            {
                // Accepts a bool or a string such as "true" or "False". Boolean.Parse throws
                // FormatException for any other text, and a null argument throws at ToString.
                // Either failure comes after the connection is already open.
                if (Boolean.Parse(enable.ToString()))
                    SendMessage(pipeClient, Request.RequestTypes.EnableSaveToX3Button, PIPE_MESSAGE_TEXT);
                else
                    SendMessage(pipeClient, Request.RequestTypes.DisableSaveToX3Button, PIPE_MESSAGE_TEXT);
            }
        }

        public void Connected()
        {
            var pipeClient = new NamedPipeClientStream(_pipeName);
            Connect(pipeClient);
            if (pipeClient.IsConnected)
            {
                SendMessage(pipeClient, Request.RequestTypes.Connected, PIPE_MESSAGE_TEXT);
            }
        }

        private void SendMessage(NamedPipeClientStream pipeClient, Request.RequestTypes requestType, string messageText)
        {
            var message = Protocol.MakeRequestMessage(requestType, PIPE_MESSAGE_TEXT);

            pipeClient.Write(message, 0, message.Length);
            // WaitForPipeDrain blocks until the server has read the whole frame, and GetResponse
            // then blocks until the reply arrives. So each public call returns only after the
            // server has answered.
            pipeClient.WaitForPipeDrain();

            do
            {
            } while (!pipeClient.IsMessageComplete);

            Response responseMessage = Protocol.GetResponse(pipeClient);

            pipeClient.Close();
            pipeClient.Dispose();
        }

        private void Connect(NamedPipeClientStream pipeClient)
        {
            if (!pipeClient.IsConnected)
            {
                try
                {
                    pipeClient.Connect(20000);
                    // ReadMode is set only after a successful connect. Only TimeoutException is
                    // caught, so any other connect failure reaches the caller.
                    pipeClient.ReadMode = PipeTransmissionMode.Message;
                }
                catch (TimeoutException)
                {
                    // X3 is not available; do nothing.
                }
            }
        }
    }
}
