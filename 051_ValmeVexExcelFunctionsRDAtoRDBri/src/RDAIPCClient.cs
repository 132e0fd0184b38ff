using System;
using System.Collections.Generic;
using System.Linq;
using ValmeVex.Data.MemoryDB;
using System.IO.Pipes;
using System.Diagnostics;
using System.Xml.Serialization;
using System.IO;

namespace ValmeVex.ExcelFunctions.RDAtoRDBridge
{
    /// <summary>
    /// Client for the server hosted by the RDA add-in. Each public call connects, sends one request
    /// frame, reads one response, and then closes the pipe. Failures are reported through Error
    /// rather than thrown, except for exceptions other than a connect timeout.
    /// </summary>
    public class RDAIPCClient
    {
        // This is the timeout value for this client process in the case that it can't connect to the server process.
        private const int TIMEOUT = 1000; // Milliseconds.

        // The Client in the IPC process.  
        private NamedPipeClientStream _pipeClient;

        // This value gets set if there are problems with the IPC communication processes.
        private Exception _error;

        // The process ID of the server, kept so a fresh pipe client can be made for each call.
        private int _serverProcessID;

        // This is the string that is used to separate parameters that get sent to the method that gets called in the server process.
        private const string PARAM_DELIMITER = "^%&PARAMDELIM&%^";

        /// <summary>
        /// Constructor for the RDAIPCClient class.  This constructor assumes that _this_ process is the RDA add-in process.
        /// </summary>
        public RDAIPCClient()
        {
            // With no ID given, the pipe name uses this process's ID, so the server must run in
            // the same process.
            SetupClient(Process.GetCurrentProcess().Id);
        }

        /// <summary>
        /// Constructor for the RDAIPCClient class.  This constructor should only be used if a non-RDA add-in process needs to 
        /// make use of the IPC services provided in the class.
        /// </summary>
        /// <param name="serverProcessID">The serverProcessID of the RDA add-in process that hosts the RDAIPCServer object to communicate with.</param>
        public RDAIPCClient(int serverProcessID)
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
            // Get the named pipe up with the process ID appended to the name in order to make a unique pipe endpoint name.
            _serverProcessID = processID;
            _pipeClient = new NamedPipeClientStream("RDASERVER_17e133d4-4395-4a13-9435-b6b5b1af061d_" + processID.ToString());
        }

        /// <summary>
        /// Only a TimeoutException is turned into a false return. Any other exception from Connect
        /// propagates to the caller.
        /// </summary>
        private bool ConnectPipe(ref Exception error)
        {
            try
            {
                // Each call closes its pipe, so a new client stream is made before connecting.
                SetupClient(_serverProcessID);

                // Waits at most TIMEOUT, which is 1000 ms, for the server to accept.
                _pipeClient.Connect(RDAIPCClient.TIMEOUT);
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
        /// Sends an ExecuteXMLQuery Request to the named pipe and expects a response as to whether the internal
        /// RDAIPCServer class was successful in retreiving the data from RDA or not.
        /// </summary>
        /// <param name="xmlQuery">The query, as an xml string, to send over.</param>
        /// <returns>The ResultSet that results from successfully executing the query in RDA.  NULL otherwise.</returns>
        public IResultSet ExecuteXMLQuery(string xmlQuery)
        {
            // Clearing the error first means Error always describes only the latest call.
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                // Null here means the connection failed, and Error holds the TimeoutException.
                return null;
            }

            // Send a ExecuteXMLQuery request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.ExecuteXMLQuery, xmlQuery);

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            // Blocks until the server has read the whole request before waiting on its reply.
            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            string responseMessage = response.Data;

            // The pipe is closed before the FAIL check, so no path below uses it again.
            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                // On FAIL, the body text becomes the message of the exception stored in Error.
                _error = new Exception(responseMessage);
                return null;
            }

            // A success body is expected to be serialized result-set XML.
            return Serializer.DeserializeXMLToResultSet(responseMessage); 
        }

        /// <summary>
        /// Sends a ShowTaskPane Request to the named pipe to show the task pane.
        /// </summary>
        public void ShowTaskPane()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a ShowTaskPane request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            // The body is a single space, one UTF-8 byte, so the length field is 1.
            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.ShowTaskPane, " ");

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
        /// Sends an AddNewAccounts request to the named pipe to have the host generate a new collection of accounts in the
        /// AccountLink sheet the next time it outputs one.
        /// </summary>
        public void AddNewAccounts()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a AddNewAccounts request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.AddNewAccounts, " ");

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
        /// Sends a StartRDAddInDataLoad Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public void StartRDAddInDataLoad()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a StartRDAddInDataLoad request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.StartRDAddInDataLoad, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);
            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
                return;
            }
        }

        /// <summary>
        /// Sends a TurnOnAutoDataLoad Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public void TurnOnAutoDataLoad()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a TurnOnAutoDataLoad request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.TurnOnAutoDataLoad, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);
            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
                return;
            }
        }

        /// <summary>
        /// Sends a TurnOffAutoDataLoad Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public void TurnOffAutoDataLoad()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a TurnOffAutoDataLoad request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.TurnOffAutoDataLoad, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);
            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
                return;
            }
        }

        /// <summary>
        /// Sends a GetRDAConfigText Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the text from the RDA config file and placing it back onto the pipe.
        /// </summary>
        /// <returns>The string that was retrieved from the RDA config file.  NULL otherwise</returns>
        public string GetRDAConfigText()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                // A connect failure returns "", while a FAIL reply returns null. Callers can tell
                // the two apart.
                return "";
            }

            // Send a GetRDAConfigText request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            // The literal text is sent as the request body along with the type code.
            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.GetConfigFileText, "GETCONFIGFILETEXT");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            string responseMessage = response.Data;

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
                return null;
            }

            return responseMessage;
        }

        /// <summary>
        /// Sends a GetAccountsForLink Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the accounts for the given AccountLink.
        /// </summary>
        /// <param name="link">The link name to use to retreive the accounts from RDA.</param>
        /// <returns>A List<string[]> with each string array containing two column names (their internal ID number and their name)
        /// for each account in the given link.</returns>
        public List<string[]> GetAccountsForLink(string link)
        {
            // -1 is sent as the text "-1" for maxAccountsToReturn.
            return GetAccountsForLink(link, -1);
        }
        /// <summary>
        /// Sends a GetAccountsForLink Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the accounts for the given AccountLink.
        /// </summary>
        /// <param name="link">The link name to use to retreive the accounts from RDA.</param>
        /// <param name="maxAccountsToReturn">The maximum number of accounts to consider when searching for values in this account link.</param>
        /// <returns>A List<string[]> with each string array containing two column names (their internal ID number and their name)
        /// for each account in the given link.</returns>
        public List<string[]> GetAccountsForLink(string link, int maxAccountsToReturn)
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                // Null means no connection. A FAIL reply instead returns an empty list, with Error
                // set.
                return null;
            }

            List<string[]> response = new List<string[]>();

            // Send a GetAccountsForLink request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            // Parameters are joined with PARAM_DELIMITER in this order (link, max), and the server
            // splits them back by position.
            string requestData = Request.MakeParamsString(new string[] { link, maxAccountsToReturn.ToString() });
            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.GetAccountsForLink, requestData);

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response rdaResponse = Protocol.GetResponse(_pipeClient);

            string responseMessage = rdaResponse.Data;

            _pipeClient.Close();

            if (rdaResponse.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(rdaResponse.Data);
                return response;
            }

            // A success body must be the XML form of List<string[]>. Any other content makes
            // Deserialize throw.
            XmlSerializer serializer = new XmlSerializer(typeof(List<string[]>));
            StringReader stream = new StringReader(responseMessage);

            response = (List<string[]>)serializer.Deserialize(stream);
            stream.Close();

            return response;
        }

        /// <summary>
        /// Sends a GetAccountsForAttribute Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the accounts that match the given criteria.
        /// </summary>
        /// <param name="attributeName">The name (number) of the attribute to be used to find the records matching the given attributeValue.</param>
        /// <param name="attributeValue">The value to find in the given attribute.</param>
        /// <returns>A List<string[]> with each string array containing two column names (their internal ID number and their name)
        /// for each account that was found.</returns>
        public List<string[]> GetAccountsForAttribute(string attributeName, string attributeValue)
        {
            // -1 is sent as the text "-1" for maxAccountsToReturn.
            return GetAccountsForAttribute(attributeName, attributeValue, -1);
        }
        /// <summary>
        /// Sends a GetAccountsForAttribute Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the accounts that match the given criteria.
        /// </summary>
        /// <param name="attributeName">The name (number) of the attribute to be used to find the records matching the given attributeValue.</param>
        /// <param name="attributeValue">The value to find in the given attribute.</param>
        /// <param name="maxAccountsToReturn">The maximum number of accounts to consider when searching for values in this account link.</param>
        /// <returns>A List<string[]> with each string array containing two column names (their internal ID number and their name)
        /// for each account that was found.</returns>
        public List<string[]> GetAccountsForAttribute(string attributeName, string attributeValue, int maxAccountsToReturn)
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                // Null means no connection. A FAIL reply instead returns an empty list, with Error
                // set.
                return null;
            }

            List<string[]> response = new List<string[]>();

            // Send a GetAccountsForAttribute request and wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            // The positional order is attribute name, value, then max count. The server reads the
            // parameters by index.
            string requestData = Request.MakeParamsString(new string[] { attributeName, attributeValue, maxAccountsToReturn.ToString() });
            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.GetAccountsForAttribute, requestData);

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response rdaResponse = Protocol.GetResponse(_pipeClient);

            string responseMessage = rdaResponse.Data;

            _pipeClient.Close();

            if (rdaResponse.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(rdaResponse.Data);
                return response;
            }

            // A success body must be the XML form of List<string[]>. Any other content makes
            // Deserialize throw.
            XmlSerializer serializer = new XmlSerializer(typeof(List<string[]>));
            StringReader stream = new StringReader(responseMessage);

            response = (List<string[]>)serializer.Deserialize(stream);
            stream.Close();

            return response;
        }

        /// <summary>
        /// Sends a GetMaxSizeInBytesForAllAccountsLink Request to the named pipe and expects a response as to whether the internal
        /// method was successful in retreiving the maximum size and placing it back onto the pipe.
        /// </summary>
        /// <returns>The integer that represents the maximum numebr of bytes the all accounts link can contain.</returns>
        public int GetMaxSizeInBytesForAllAccountsLink()
        {
            // 0 is returned for no connection, for a FAIL reply, and for a body that is not an
            // integer, so 0 alone does not mean the size is zero.
            int retVal = 0;
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return 0;
            }

            // Send a GetMaxSizeInBytesForAllAccountsLink request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.GetMaxSizeInBytesForAllAccountsLink, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            string responseMessage = response.Data;

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
                return retVal;
            }

            // If parsing fails, TryParse sets retVal to 0 and leaves Error null.
            int.TryParse(responseMessage, out retVal);
            return retVal;
        }

        /// <summary>
        /// Sends a UpdateLayoutsList Request to the named pipe and expects a response as to whether the internal
        /// method was successful in paerforming its duties or not.
        /// </summary>
        public void UpdateLayoutsList()
        {
            _error = null;

            if (!ConnectPipe(ref _error))
            {
                return;
            }

            // Send a UpdateLayoutsList request && wait for a response.
            _pipeClient.ReadMode = PipeTransmissionMode.Message;

            byte[] messageBytes = Protocol.MakeRequestMessage(Request.RequestTypes.UpdateLayoutsList, " ");

            _pipeClient.Write(messageBytes, 0, messageBytes.Length);

            _pipeClient.WaitForPipeDrain();

            while (_pipeClient.IsMessageComplete != true) { }

            Response response = Protocol.GetResponse(_pipeClient);

            _pipeClient.Close();

            if (response.ResponseType == Response.ResponseTypes.FAIL)
            {
                _error = new Exception(response.Data);
                return;
            }
        }
    }
}
