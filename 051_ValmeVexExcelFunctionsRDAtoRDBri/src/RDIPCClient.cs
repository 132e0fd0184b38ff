using System;
using System.Collections.Generic;
using System.Linq;
using System.IO.Pipes;
using System.Diagnostics;

namespace ValmeVex.ExcelFunctions.RDAtoRDBridge
{
    /// <summary>
    /// Client for the server behind the second pipe name. Each call connects, sends one
    /// RDAToRDRequest frame, reads one Response, and then closes the pipe. Errors surface through
    /// Error.
    /// </summary>
    public class RDIPCClient
    {
        // This is the timeout value for this client process in the case that it can't connect to the server process.
        private const int TIMEOUT = 1000; // Milliseconds.

        // The Client in the IPC process.  
        private NamedPipeClientStream _pipeClient;

        // The ID of the server process, kept so that a new pipe can be made for each call.
        private int _serverProcessID;

        // This value gets set if there are problems with the IPC communication processes.
        private Exception _error;

        // This is the string that is used to separate parameters that get sent to the method that gets called in the server process.
        private const string PARAM_DELIMITER = "^%&PARAMDELIM&%^";

        // This is the string that is used to delimit a list of values (for example a list of layout names).
        private const string CONST_LIST_DELIMITER = "^%&LISTDELIMITER&%^";

        /// <summary>
        /// Constructor for the RDIPCClient class.  This constructor assumes that the server runs in _this_ process.
        /// </summary>
        public RDIPCClient()
        {
            // With no ID given, the pipe name uses this process's ID, so the server must run in
            // the same process.
            SetupClient(Process.GetCurrentProcess().Id);
        }

        /// <summary>
        /// Constructor for the RDIPCClient class.  This constructor should only be used if another process needs to 
        /// make use of the IPC services provided in the class.
        /// </summary>
        /// <param name="serverProcessID">The ID of the process that hosts the server object to communicate with.</param>
        public RDIPCClient(int serverProcessID)
        {
            SetupClient(serverProcessID);
        }

        /// <summary>
        /// Gets the Exception that gets generated during the IPC calls.
        /// </summary>
        public Exception Error
        {
            get { return _error; }
        }

        private void SetupClient(int processID)
        {
            _serverProcessID = processID;
            // Get the named pipe up with the process ID appended to the name in order to make a unique pipe endpoint name.
            _pipeClient = new NamedPipeClientStream("RDASERVER_21FB708B-EC56-479F-AEA7-987172B53542_" + processID.ToString());
        }

        /// <summary>
        /// Only a TimeoutException is turned into a false return. Any other exception from Connect
        /// propagates to the caller.
        /// </summary>
        private bool ConnectPipe(ref Exception error)
        {
            _pipeClient.Dispose();
            SetupClient(_serverProcessID);
            try
            {
                _pipeClient.Connect(RDIPCClient.TIMEOUT);
                error = null;
                return true;
            }
            catch (TimeoutException toX)
            {
                error = toX;
                return false;
            }
        }

        /// <summary>
        /// Sends a ReloadRDAAddIn Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public void ReloadRDAAddIn(string multiversionConfigNameToActivate)
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a ReloadRDAAddIn request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            // A null or empty config name is sent as an 8-byte frame with no body.
            byte[] messageBytes = Protocol.MakeRequestMessage(RDAToRDRequest.RequestTypes.ReloadRDAAddIn, multiversionConfigNameToActivate);

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
            }
        }

        /// <summary>
        /// Sends a ReloadRDAAddIn_GetMultiVerConfigNameToActivate Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the name of the config to activate and placing it back onto the pipe.
        /// </summary>
        /// <returns>The name of the config to activate.  An empty string otherwise</returns>
        public string ReloadRDAAddIn_GetMultiVerConfigNameToActivate()
        {
            string retVal = "";
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                // An empty string is returned for no connection and for a FAIL reply. Only Error
                // tells them apart.
                return "";
            }

            // Send a ReloadRDAAddIn_GetMultiVerConfigNameToActivate request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(RDAToRDRequest.RequestTypes.ReloadRDAAddIn_GetMultiVerConfigNameToActivate, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
            }
            else
            {
                retVal = response.Data;
            }

            return retVal;
        }

        /// <summary>
        /// Sends a GetListOfLayouts Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public List<string> GetListOfLayouts()
        {
            List<string> retVal = new List<string>();
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                // Null means no connection. A FAIL reply instead returns an empty list, with Error
                // set.
                return null;
            }

            // Send a GetListOfLayouts request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(RDAToRDRequest.RequestTypes.GetListOfLayouts, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
            }
            else
            {
                // RemoveEmptyEntries drops empty names. For example, "A" + CONST_LIST_DELIMITER +
                // CONST_LIST_DELIMITER + "B" gives ["A", "B"].
                retVal = response.Data.Split(new string[] { CONST_LIST_DELIMITER }, StringSplitOptions.RemoveEmptyEntries).ToList();
            }

            return retVal;
        }

        /// <summary>
        /// Sends the layout name as the body and reports a FAIL reply through Error. Nothing is
        /// returned.
        /// </summary>
        public void GenerateThisLayout(string layoutName)
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a GenerateThisLayout request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            // A null or empty layout name is sent as an 8-byte frame with no body.
            byte[] messageBytes = Protocol.MakeRequestMessage(RDAToRDRequest.RequestTypes.GenerateThisLayout, layoutName);

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
            }
        }

        /// <summary>
        /// Sends a OpenManageLayouts Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public void OpenManageLayouts()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a OpenManageLayouts request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(RDAToRDRequest.RequestTypes.OpenManageLayouts, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
            }
        }
    }
}
