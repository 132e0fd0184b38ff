/*
 * Sends command requests to a named pipe server through one client stream field that the instance
 * reuses. Each public method connects the current stream if needed, waiting up to 20 seconds and
 * ignoring a timeout. Only when connected does it send one frame whose type code picks the
 * command, wait for the server to read it and reply, then close the stream. Methods that take an
 * argument first map it to a RequestTypes code. Calls on one instance must not overlap, because
 * each call closes and replaces the shared stream.
 */
using System.IO.Pipes;
using System;

namespace FenlaVan
{
    public class X3AddInIPCClient
    {
        /// <summary>
        /// The body is always this one space, so each request frame is 9 bytes and the type code
        /// alone selects the command.
        /// </summary>
        private const string PIPE_MESSAGE_TEXT = " ";

        /// <summary>
        /// SendMessage closes and disposes this stream after each exchange and replaces it with a
        /// new stream for the same pipe, so later calls on the same instance connect again.
        /// </summary>
        private NamedPipeClientStream _pipeClient;

        private readonly string _pipeName;

        public X3AddInIPCClient(string pipeName)
        {
            _pipeName = pipeName;
            // The stream starts unconnected; no pipe I/O happens until the first public call.
            _pipeClient = new NamedPipeClientStream(pipeName);
        }

        public void Connect()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.Connect, PIPE_MESSAGE_TEXT);
        }

        public void IsX3RibbonLoaded()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.IsX3RibbonLoaded, PIPE_MESSAGE_TEXT);
        }

        public void IsX3Connected()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.IsX3Connected, PIPE_MESSAGE_TEXT);
        }

        public void ServerSettings()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.ServerSettings, PIPE_MESSAGE_TEXT);
        }

        public void BrowseForTemplates()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.BrowseForTemplates, PIPE_MESSAGE_TEXT);
        }

        public void BrowseForReports()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.BrowseForReports, PIPE_MESSAGE_TEXT);
        }

        public void SageIntelligenceSettings()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.SageIntelligenceSettings, PIPE_MESSAGE_TEXT);
        }

        public void Settings()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.Settings, PIPE_MESSAGE_TEXT);
        }

        public void RefreshAll()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.RefreshAll, PIPE_MESSAGE_TEXT);
        }

        public void SaveToX3()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.SaveToX3, PIPE_MESSAGE_TEXT);
        }

        public void QueryActionPaneVisibility()
        {
            Connect(_pipeClient);
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, Request.RequestTypes.QueryActionPanelVisibility, PIPE_MESSAGE_TEXT);
        }

        public void ToggleShowActionPanel(bool show)
        {
            Connect(_pipeClient);
            Request.RequestTypes actionChoice;
            // ShowActionPanel is sent as 6 and HideActionPanel as 7. The choice is made even when
            // Connect timed out, but nothing is sent in that case.
            if (show)
                actionChoice = Request.RequestTypes.ShowActionPanel;
            else
                actionChoice = Request.RequestTypes.HideActionPanel;
          
            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, actionChoice, PIPE_MESSAGE_TEXT);
        }

        public void OnTableGrow(Request.OnTableGrow onTableGrowAction)
        {
            Connect(_pipeClient);
            Request.RequestTypes actionChoice;
            // ShiftCellsDown maps to code 8 and InsertRows to 9. Every other value, including a
            // cast integer outside 1 to 3, falls through to OnTableGrow_DoNothing, code 10.
            if (onTableGrowAction == Request.OnTableGrow.ShiftCellsDown)
                actionChoice = Request.RequestTypes.OnTableGrow_ShiftCellsDown;
            else if (onTableGrowAction == Request.OnTableGrow.InsertRows)
                actionChoice = Request.RequestTypes.OnTableGrow_InsertRows;
            else 
                actionChoice = Request.RequestTypes.OnTableGrow_DoNothing;

            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, actionChoice, PIPE_MESSAGE_TEXT);
        }

        public void OnTableShrink(Request.OnTableShrink onTableShrinkAction)
        {
            Connect(_pipeClient);
            Request.RequestTypes actionChoice;
            // DeleteCells maps to 11 and DeleteRows to 12. Anything else becomes
            // OnTableShrink_DoNothing, code 13.
            if (onTableShrinkAction == Request.OnTableShrink.DeleteCells)
                actionChoice = Request.RequestTypes.OnTableShrink_DeleteCells;
            else if (onTableShrinkAction == Request.OnTableShrink.DeleteRows)
                actionChoice = Request.RequestTypes.OnTableShrink_DeleteRows;
            else
                actionChoice = Request.RequestTypes.OnTableShrink_DoNothing;

            if (_pipeClient.IsConnected)
                SendMessage(_pipeClient, actionChoice, PIPE_MESSAGE_TEXT);
        }

        private void Connect(NamedPipeClientStream pipeClient)
        {
            try
            {
                // An already-connected stream is left alone, so the 20-second wait applies only to
                // an unconnected stream.
                if (!pipeClient.IsConnected)
                {
                    pipeClient.Connect(20000);
                    // Every caller passes _pipeClient, so setting ReadMode on the field changes
                    // the same stream that just connected. Message mode is applied only after a
                    // successful connect; other exceptions from Connect reach the caller.
                    _pipeClient.ReadMode = PipeTransmissionMode.Message;
                }
            }
            catch (TimeoutException)
            {
               // X3 is not available; do nothing.
            }
        }

        private void SendMessage(NamedPipeClientStream pipeClient, Request.RequestTypes requestType, string messageText)
        {
            var message = Protocol.MakeRequestMessage(requestType, PIPE_MESSAGE_TEXT);

            pipeClient.Write(message, 0, message.Length);
            // Blocks until the server has read the whole frame. GetResponse then blocks until the
            // reply arrives, so each public call returns only after the server answers.
            pipeClient.WaitForPipeDrain();

            do
            {
            } while (!pipeClient.IsMessageComplete);

            Response responseMessage = Protocol.GetResponse(pipeClient);

            // Each command uses its own connection, so the server has to accept a new connection
            // for every request.
            pipeClient.Close();
            pipeClient.Dispose();
            _pipeClient = new NamedPipeClientStream(_pipeName);
        }
    }
}
