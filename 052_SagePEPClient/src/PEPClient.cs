namespace Sage.PEP.Client
{
    using System;
    using System.Text;
    using System.Xml.Serialization;
    using System.Xml;
    using System.IO;
    using Microsoft.Win32;
    using System.Net;
    using log4net;
    using Sage.PEP.Client.PEPWebService;
    using Sage.PEP.Logging;

    [System.Runtime.InteropServices.ComDefaultInterface(typeof(IPEPClient))]
    [System.Runtime.InteropServices.ProgId("Sage.PEP.Client.PEPClient")]
    [System.Runtime.InteropServices.Guid("40B7F11B-13D3-4bcc-8153-27091FE554A4")]
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.ComVisible(true)]
    public class PEPClient : IPEPClient
    {
        private Data.PEPData m_pepData = new Sage.PEP.Client.Data.PEPData();
        private string m_uploadData = string.Empty;

        private string m_url = string.Empty;
        private bool m_proxyEnabled = false;
        private bool m_proxyUseDefault = true;
        private bool m_proxyUseDefaultCredentials = true;
        private string m_proxyURL;
        private string m_proxyUser;
        private string m_proxyPwd;
        private string m_proxyDomain;

        /// <summary>
        /// Milliseconds, passed straight to the service Timeout on upload. The connectivity test
        /// does not use it.
        /// </summary>
        private int m_timeoutUpload = 10000;
        /// <summary>
        /// In KB, compared against the estimate in ValidateDataSize. 0 means unlimited.
        /// </summary>
        private uint m_maxUploadSize = 1024u;

        // The function responsible for checking PEP's disablement status will always wait
        // on a lock on this object before proceeding.  For code that will be disabling and then
        // enabling PEP in a single function, the whole block of code should be wrapped in a lock statement.
        private object m_lockObject = new object();

        /// <summary>
        /// Determines whether PEP is globally disabled for ALL applications on this machine.
        /// </summary>
        /// <returns>true if PEP is globally disabled, otwherwise false.</returns>
        public bool IsPEPGloballyDisabled()
        {
            bool result = false;
            lock (m_lockObject)
            {
                result = this.GetRegistryBool(Registry.LocalMachine, Resources.REGKEY_PEP, Resources.REGKEY_PEP_GLOBALDISABLE);
            }

            return result;
        }

        /// <summary>
        /// Determines whether PEP is disabled for the currently set ApplicationID
        /// </summary>
        /// <returns>true if PEP is disabled for current application, false otherwise.</returns>
        public bool IsPEPStopped()
        {
            bool result = false;
            lock (m_lockObject)
            {
                result = this.GetRegistryBool(Registry.LocalMachine, Resources.REGKEY_PEP_APP, m_pepData.ApplicationID);
            }

            return result;
        }

        public void GloballyDisablePEP()
        {
            lock (m_lockObject)
            {
                this.SetRegistryBool(Registry.LocalMachine, Resources.REGKEY_PEP, Resources.REGKEY_PEP_GLOBALDISABLE, true);
            }
        }

        /// <summary>
        /// Sets some default values for the application.
        /// </summary>
        /// <param name="maxUploadSize">Maximum upload size (in KB) to prevent memory errors on server</param>
        /// <param name="systemDataTimeout">Time in ms indicating how long to collect for on tick events, such as memory, network, and CPU</param>
        /// <param name="uploadTimeout">Upload timeout in milliseconds.  Values less than 0 will cause the timeout to be 0</param>
        public void SetDefaults(uint maxUploadSize, int systemDataTimeout, int uploadTimeout)
        {
            lock (m_lockObject)
            {
                // Negative timeouts are clamped to 0 rather than rejected. A maxUploadSize of 0
                // disables the size check in ValidateDataSize.
                if (uploadTimeout < 0)
                {
                    uploadTimeout = 0;
                }

                m_maxUploadSize = maxUploadSize;
                m_timeoutUpload = uploadTimeout;
                // Stored on the data object, so it travels with the serialized XML settings.
                // Unlike the tags, it is not blocked by the data lock.
                m_pepData.SystemTimeout = systemDataTimeout;
            }
        }

        /// <summary>
        /// Tests the connection to the PEP server.  Does not propogate exceptions.
        /// </summary>
        /// <returns>true if connection was made, otherwise false.</returns>
        public bool TestConnectivity()
        {
            bool result;
            lock (m_lockObject)
            {
                result = this.TestConnectivityInternal(false);
            }

            return result;
        }

        /// <summary>
        /// Sets the ApplicationID for PEP to track
        /// </summary>
        /// <param name="appID"></param>
        public void SetApplicationID(string appID)
        {
            lock (m_lockObject)
            {
                if (this.DataIsLocked)
                {
                    throw new DataLockedException("Must call Reset() before modifying data.");
                }

                m_pepData.ApplicationID = appID;
            }
        }

        /// <summary>
        /// Sets the PEP Web Service URL
        /// </summary>
        /// <param name="url">url to set</param>
        public void SetURL(string url)
        {
            lock (m_lockObject)
            {
                if (!this.GetRegistryBool(Registry.LocalMachine, Resources.REGKEY_PEP, Resources.REGKEY_SSL_DISABLE) && !url.StartsWith("https://"))
                {
                    throw new InvalidDataException("The PEP component requires SSL (https://)");
                }

                m_url = url;
            }
        }

        /// <summary>
        /// Sets various options indiciating whether PEP will collect various data.
        /// Note that when these are enabled, PEP may need higher permissions on the
        /// machine that is running the application.
        /// </summary>
        /// <param name="collectMachineID">true to collect machineID information, otherwise false</param>
        /// <param name="collectEnvironmentFields">true to collect environment fields, otherwise false</param>
        public void SetEnvironmentCollection(bool collectMachineID, bool collectEnvironmentFields)
        {
            lock (m_lockObject)
            {
                m_pepData.CollectMachineID = collectMachineID;
                m_pepData.CollectEnvironmentFields = collectEnvironmentFields;
            }
        }

        /// <summary>
        /// Determines whether to use the default proxy for the machine.  A proxy
        /// URL is not needed in that case.
        /// </summary>
        /// <param name="enable">true to use a proxy, otherwise false</param>
        /// <param name="useDefaultProxy">true to use the default machine proxy, otherwise send the acutal proxy URL as well.</param>
        /// <param name="useDefaultProxyCredentials">true to use the current machine's credentials, otherwise send Proxy Credentials</param>
        public void EnableProxy(bool enable, bool useDefaultProxy, bool useDefaultProxyCredentials)
        {
            lock (m_lockObject)
            {
                m_proxyEnabled = enable;
                m_proxyUseDefault = useDefaultProxy;
                m_proxyUseDefaultCredentials = useDefaultProxyCredentials;
            }
        }

        /// <summary>
        /// Sets the proxy URL to use
        /// </summary>
        /// <param name="url">url to use (ex:  https://google.com)</param>
        public void SetProxyURL(string url)
        {
            lock (m_lockObject)
            {
                m_proxyURL = url;
            }
        }

        /// <summary>
        /// Sets the credentials to use for a custom proxy
        /// </summary>
        /// <param name="user">the username for custom proxy credentials</param>
        /// <param name="pwd">the password for custom proxy credentials</param>
        /// <param name="domain">the domain for custom proxy credentials.  Use string.empty if you don't know what this is.</param>
        public void SetProxyCredentials(string user, string pwd, string domain)
        {
            lock (m_lockObject)
            {
                m_proxyUser = user;
                m_proxyPwd = pwd;
                m_proxyDomain = domain;
            }
        }

        /// <summary>
        /// Sets Tag1 data
        /// </summary>
        /// <param name="tag">tag string</param>
        public void SetTag1(string tag)
        {
            lock (m_lockObject)
            {
                if (this.DataIsLocked)
                {
                    throw new DataLockedException("Must call Reset() before modifying data.");
                }

                m_pepData.Tag1 = tag;
            }
        }

        /// <summary>
        /// Sets Tag2 data.
        /// </summary>
        /// <param name="tag">tag string</param>
        public void SetTag2(string tag)
        {
            lock (m_lockObject)
            {
                if (this.DataIsLocked)
                {
                    throw new DataLockedException("Must call Reset() before modifying data.");
                }

                m_pepData.Tag2 = tag;
            }
        }

        /// <summary>
        /// Sets key/value pairs for custom environment fields
        /// </summary>
        /// <param name="keys">the keys</param>
        /// <param name="values">the value for each key</param>
        public void SetCustomEnvironmentFields(string[] keys, string[] values)
        {
            lock (m_lockObject)
            {
                if (this.DataIsLocked)
                {
                    throw new DataLockedException("Must call Reset() before modifying data.");
                }

                m_pepData.SetCustomEnvironmentFields(keys, values);
            }
        }

        /// <summary>
        /// Adds a key/value pair to the custom environment fields.
        /// </summary>
        /// <param name="key">key to add</param>
        /// <param name="valueString">value for the key</param>
        public void AddCustomEnvironmentField(string key, string valueString)
        {
            lock (m_lockObject)
            {
                if (this.DataIsLocked)
                {
                    throw new DataLockedException("Must call Reset() before modifying data.");
                }

                m_pepData.AddCustomEnvironmentField(key, valueString);
            }
        }

        /// <summary>
        /// Adds a key/value pair to be sent to the PEP server.
        /// </summary>
        /// <param name="key">key to add</param>
        /// <param name="valueString">value for the key</param>
        public void AddApplicationDataField(string key, string valueString)
        {
            lock (m_lockObject)
            {
                if (this.DataIsLocked)
                {
                    throw new DataLockedException("Must call Reset() before modifying data.");
                }

                m_pepData.AddApplicationDataField(key, valueString);
            }
        }

        /// <summary>
        /// Returns an XML string of whatever data will be uploaded.  This is mostly a debugging
        /// function, very little error handling is done.  Will return string.Empty on failure.
        /// </summary>
        /// <returns>xml string of uploaded data.</returns>
        public string PreviewUpload()
        {
            string result = string.Empty;

            lock (m_lockObject)
            {
                // Uses the same checks as Upload but returns string.Empty instead of statuses or
                // exceptions. A successful preview still builds and caches the XML, so it locks
                // the data just as Upload does.
                if (this.IsPEPGloballyDisabled() || this.IsPEPStopped())
                {
                    result = string.Empty;
                    return result;
                }

                if (string.IsNullOrEmpty(m_pepData.ApplicationID))
                {
                    result = string.Empty;
                    return result;
                }

                string dataToUpload = this.BuildXML();
                // An oversized result stays cached, so the data remains locked even though
                // string.Empty is returned.
                if(!this.ValidateDataSize(dataToUpload))
                {
                    result = string.Empty;
                    return result;
                }

                result = dataToUpload;
            }

            return result;
        }

        /// <summary>
        /// Execute an upload for the current data.
        /// </summary>
        /// <returns>An UploadResponse enum describing the result of the upload</returns>
        public UploadResponse Upload()
        {
            UploadResponse result = UploadResponse.UPLOAD_OK;

            lock (m_lockObject)
            {
                // The disable switches are checked before the ApplicationID. A stopped or disabled
                // client therefore returns a status instead of throwing. Both checks re-enter
                // m_lockObject, which the lock statement allows on the same thread.
                if (this.IsPEPGloballyDisabled())
                {
                    return UploadResponse.UPLOAD_GLOBAL_SHUTDOWN;
                }

                if (this.IsPEPStopped())
                {
                    return UploadResponse.UPLOAD_STOP_APP;
                }

                if (string.IsNullOrEmpty(m_pepData.ApplicationID))
                {
                    throw new InvalidDataException("ApplicationID is not set");
                }

                // Runs before BuildXML so that a missing URL, a missing proxy URL or a connection
                // exception stops the upload before the data is locked. Only exceptions stop it
                // here; the boolean result is not examined.
                this.TestConnectivityInternal(true);

                // After this call the data is locked. It stays locked after a successful or failed
                // upload until Reset() is called.
                string dataToUpload = this.BuildXML();
                if (!this.ValidateDataSize(dataToUpload))
                {
                    throw new InvalidDataException("Data size exceeds maximum");
                }

                Sage.PEP.Client.PEPWebService.UploadResponse webServiceRes = Sage.PEP.Client.PEPWebService.UploadResponse.UPLOAD_OK;
                try
                {
                    PEPLogger.LogInfo(m_pepData.ApplicationID, "Uploading PEP data...");
                    Sage.PEP.Client.PEPWebService.PEPWebService service = new Sage.PEP.Client.PEPWebService.PEPWebService();
                    service.Url = m_url;
                    service.Proxy = GetProxy();
                    service.Timeout = m_timeoutUpload;

                    webServiceRes = service.UploadData(dataToUpload);
                    PEPLogger.LogInfo(m_pepData.ApplicationID, "Upload complete.  Response:  " + webServiceRes.ToString());
                    result = this.HandleWebServiceResponse(webServiceRes);
                }
                catch (Exception ex)
                {
                    PEPLogger.LogError(m_pepData.ApplicationID, "Upload failed: " + ex.Message);
                    // Any failure in the web call is logged and rethrown through
                    // PEPExceptionHelper, so COM callers see the wrapped exception instead of a
                    // status value.
                    throw PEPExceptionHelper.GetWrappedException(ex);
                }
            }

            return result;
        }

        /// <summary>
        /// Clears out any currently set data.
        /// </summary>
        public void Reset()
        {
            lock (m_lockObject)
            {
                // Clearing m_uploadData is what releases the lock taken by BuildXML, and it forces
                // the next upload to re-serialize.
                m_pepData.Reset();
                m_uploadData = string.Empty;
            }
        }

        /// <summary>
        /// The first successful build is cached in m_uploadData and returned as is until Reset()
        /// clears it. A non-empty cache is also what DataIsLocked tests, so building the XML is
        /// what freezes the tags, ID and fields. If serialization throws, the error is only logged
        /// and m_uploadData stays empty. The caller then gets string.Empty and the data stays
        /// editable.
        /// </summary>
        private string BuildXML()
        {
            //Only allow the XML to be built once, after that return that single instance
            //until a reset is called.  This allows us to lock additional data writes from occuring.
            if (m_uploadData != string.Empty)
            {
                return m_uploadData;
            }

            try
            {
                MemoryStream memStream = new MemoryStream();
                XmlSerializer ser = new XmlSerializer(typeof(Sage.PEP.Client.Data.PEPData));

                using (XmlTextWriter xmlWriter = new XmlTextWriter(memStream, Encoding.UTF8))
                {
                    ser.Serialize(xmlWriter, m_pepData);
                    memStream.Seek(0, SeekOrigin.Begin);
                    using (TextReader reader = new StreamReader(memStream))
                    {
                        m_uploadData = reader.ReadToEnd();
                    }
                }
            }
            catch (Exception ex)
            {
                PEPLogger.LogError(m_pepData.ApplicationID, "BuildXML failed: " + ex.Message);

                if (ex.InnerException != null)
                {
                    PEPLogger.LogError(m_pepData.ApplicationID, ex.InnerException.Message.ToString());
                }
            }

            return m_uploadData;
        }

        /// <summary>
        /// True once BuildXML has produced output. Every data setter throws DataLockedException
        /// while this holds, so the XML that is sent always matches the XML that was previewed or
        /// size-checked. Only Reset() unlocks it.
        /// </summary>
        private bool DataIsLocked
        {
            get
            {
                return !string.IsNullOrEmpty(m_uploadData);
            }
        }

        /// <summary>
        /// Checks the configuration first: a URL, and a proxy URL when a custom proxy is enabled.
        /// When throwExceptions is false, every failure simply yields false. When it is true,
        /// configuration errors throw InvalidDataException and connection errors are wrapped.
        /// </summary>
        private bool TestConnectivityInternal(bool throwExceptions)
        {
            bool result = false;
            if (string.IsNullOrEmpty(m_url))
            {
                if (throwExceptions)
                {
                    throw new InvalidDataException("No URL was specified.");
                }
            }
            else if (m_proxyEnabled && !m_proxyUseDefault && string.IsNullOrEmpty(m_proxyURL))
            {
                if (throwExceptions)
                {
                    throw new InvalidDataException("Proxy is enabled but no Proxy URL was specified.");
                }
            }
            else
            {
                try
                {
                    Sage.PEP.Client.PEPWebService.PEPWebService service = new Sage.PEP.Client.PEPWebService.PEPWebService();
                    service.Url = m_url;
                    service.Proxy = GetProxy();

                    PEPLogger.LogInfo(m_pepData.ApplicationID, "Testing connection to:  " + service.Url);
                    result = service.TestConnection();
                }
                catch (Exception ex)
                {
                    PEPLogger.LogError(m_pepData.ApplicationID, "Unable to connect to server.  " + ex.Message);

                    if (throwExceptions)
                    {
                        throw PEPExceptionHelper.GetWrappedException(ex);
                    }
                }
            }

            return result;
        }

        /// <summary>
        /// Returns false when the key is missing, when the value is missing (the default is 0) or
        /// when the registry cannot be read. A read error is logged rather than thrown, so an
        /// unreadable registry counts as "not disabled". Any non-zero DWORD reads as true.
        /// </summary>
        private bool GetRegistryBool(RegistryKey hive, string parentKey, string subKey)
        {
            bool result = false;

            try
            {
                RegistryKey key = hive.OpenSubKey(parentKey);
                if (key != null)
                {
                    result = Convert.ToBoolean(key.GetValue(subKey, 0));
                }
            }
            catch (Exception ex)
            {
                PEPLogger.LogError(m_pepData.ApplicationID, "Could not access registry: " + ex.Message);
            }

            return result;
        }

        /// <summary>
        /// OpenSubKey never creates keys, so nothing is written when parentKey does not exist.
        /// Access errors, such as lacking write rights to HKLM, are only logged.
        /// </summary>
        private void SetRegistryBool(RegistryKey hive, string parentKey, string subKey, bool value)
        {
            try
            {
                RegistryKey key = hive.OpenSubKey(parentKey, true);
                if (key != null)
                {
                    key.SetValue(subKey, value, RegistryValueKind.DWord);
                }
            }
            catch (Exception ex)
            {
                PEPLogger.LogError(m_pepData.ApplicationID, "Could not access registry: " + ex.Message);
            }
        }

        /// <summary>
        /// Turns the server's answer into the client's own enum. Both shutdown answers are also
        /// written to HKLM, so later IsPEPGloballyDisabled/IsPEPStopped checks refuse without
        /// contacting the server. Any value not listed maps to UPLOAD_OK.
        /// </summary>
        private UploadResponse HandleWebServiceResponse(Sage.PEP.Client.PEPWebService.UploadResponse serviceResponse)
        {
            UploadResponse retVal = UploadResponse.UPLOAD_OK;
            switch (serviceResponse)
            {
                case Sage.PEP.Client.PEPWebService.UploadResponse.UPLOAD_GLOBAL_SHUTDOWN:
                    PEPLogger.LogInfo(m_pepData.ApplicationID, "Globally disabling PEP");
                    // Takes m_lockObject again while Upload already holds it. This works only
                    // because the lock is re-entrant on the same thread.
                    GloballyDisablePEP();
                    retVal = UploadResponse.UPLOAD_GLOBAL_SHUTDOWN;
                    break;
                case Sage.PEP.Client.PEPWebService.UploadResponse.UPLOAD_STOP_APP:
                    PEPLogger.LogInfo(m_pepData.ApplicationID, "Stopping PEP for current application");
                    // The application's stop flag is a value named after the ApplicationID under
                    // the per-application key. This is the same value IsPEPStopped reads.
                    this.SetRegistryBool(Registry.LocalMachine, Resources.REGKEY_PEP_APP, m_pepData.ApplicationID, true);
                    retVal = UploadResponse.UPLOAD_STOP_APP;
                    break;
                case Sage.PEP.Client.PEPWebService.UploadResponse.UPLOAD_INVALID_FORMAT:
                    retVal = UploadResponse.UPLOAD_INVALID_FORMAT;
                    break;
                case Sage.PEP.Client.PEPWebService.UploadResponse.UPLOAD_INVALID_APP:
                    retVal = UploadResponse.UPLOAD_INVALID_APP;
                    break;
                case Sage.PEP.Client.PEPWebService.UploadResponse.UPLOAD_DATABASE_ERROR:
                    retVal = UploadResponse.UPLOAD_DATABASE_ERROR;
                    break;
                default:
                    retVal = UploadResponse.UPLOAD_OK;
                    break;
            }

            return retVal;
        }

        /// <summary>
        /// Estimates the size as two bytes per character, in KB, and compares it with
        /// m_maxUploadSize. For example, 1536 characters gives 1536 * 2 / 1024 = 3 KB. Decimal
        /// keeps fractions, so 3.001 KB fails a 3 KB limit. A limit of 0 turns the check off and
        /// always passes.
        /// </summary>
        private bool ValidateDataSize(string data)
        {
            if (m_maxUploadSize == 0)
            {
                return true;
            }

            decimal fileSize = data.Length;
            fileSize *= 2;
            fileSize /= 1024;

            PEPLogger.LogInfo(m_pepData.ApplicationID, string.Format("Data size is: {0} kb", fileSize));
            PEPLogger.LogInfo(m_pepData.ApplicationID, string.Format("Data maximum size is: {0} kb", m_maxUploadSize));

            return fileSize <= m_maxUploadSize;
        }

        /// <summary>
        /// Returns null when proxying is disabled, and that value is assigned to the service
        /// unchanged. A custom proxy bypasses local addresses, as the second WebProxy argument is
        /// true. Credentials are applied to whichever proxy was chosen.
        /// </summary>
        private IWebProxy GetProxy()
        {
            IWebProxy proxy = null;
            if (m_proxyEnabled)
            {
                if (m_proxyUseDefault)
                {
                    proxy = WebRequest.DefaultWebProxy;
                }
                else
                {
                    proxy = new WebProxy(m_proxyURL, true);
                }

                if (m_proxyUseDefaultCredentials)
                {
                    proxy.Credentials = CredentialCache.DefaultNetworkCredentials;
                }
                else
                {
                    proxy.Credentials = new NetworkCredential(m_proxyUser, m_proxyPwd, m_proxyDomain);
                }
            }

            return proxy;
        }
    }
}
