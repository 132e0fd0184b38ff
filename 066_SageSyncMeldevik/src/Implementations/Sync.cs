/*
 * Wraps a SOAP data-sync service in blocking calls that log the caller's email, run through a
 * shared SoapServiceProxy, and wrap each reply in ReturnValues. The proxy wrapper gets
 * CreateEndpoint as a factory delegate, so a client is built from whatever URL, proxy and
 * Configuration values the instance holds when the factory is invoked. Each public call starts the
 * client's Task-based operation and waits on it with WaitForTask. Outgoing payloads are
 * compressed, and GetData's reply is decompressed, by the helper that the PayloadEncoding setter
 * creates. Configuration is loaded lazily and also carries the timeouts that WEBTIMEOUT writes.
 */
using System;
using System.ServiceModel;
using System.Diagnostics;
using System.Configuration;
using Sage.Sync.Meldevik.DataTypes;
using Sage.Sync.Meldevik.Configuration;
using Sage.Sync.Meldevik.Helpers;

namespace Sage.Sync.Meldevik.Implementations
{
	class Sync
	{
		#region Constructors
		/// <summary>
		/// Setting PayloadEncoding here is what creates m_compressionHelper; without it the payload
		/// methods would have no helper to call.
		/// </summary>
		public Sync(System.Text.Encoding payloadEncoding)
		{
			Logger = new Helpers.Logger();
			PayloadEncoding = payloadEncoding;
			// Writes 600 into both ReceiveTimeout and SendTimeout, which CreateEndpoint reads as
			// seconds, so the default is ten minutes each way.
			WEBTIMEOUT = 600;
			// The lambda reads the instance's fields only when it runs, so HTTPURL and proxy
			// settings assigned after construction still reach the client it builds.
			m_serviceProxy = new SoapServiceProxy<SNCEndpoint.DataSyncSoapClient>("SNCEndpoint", () => CreateEndpoint(), Configuration.MaxRetry, Configuration.RetryDelayMilliseconds);
			m_serviceProxy.TraceEvent += ServiceProxy_TraceEvent;
		}
		/// <summary>
		/// Copies URL, timeout and encoding; proxy address and credentials are copied only when the
		/// source uses a proxy, otherwise they stay unset here. The new service proxy keeps the
		/// source's name, attempt count and wait time, but its factory builds clients from this
		/// instance.
		/// </summary>
		public Sync(Sync src)
		{
			Logger = new Helpers.Logger();
			HTTPURL = src.HTTPURL;
			WEBTIMEOUT = src.WEBTIMEOUT;
			PayloadEncoding = src.PayloadEncoding;
			if (src.UseProxy)
			{
				UseProxy = src.UseProxy;
				SetProxy(src.Proxy, src.ProxyPort);
				SetProxySecurity(src.ProxyUser, src.ProxyPassword);
			}
			m_serviceProxy = new SoapServiceProxy<SNCEndpoint.DataSyncSoapClient>(src.m_serviceProxy.ServiceName , () => CreateEndpoint(), src.m_serviceProxy.MaxAttempts, src.m_serviceProxy.WaitTime);
			m_serviceProxy.TraceEvent += ServiceProxy_TraceEvent;
		}
		#endregion
		#region Private Properties
		private Helpers.Logger Logger = new Helpers.Logger();
		private string Proxy { get; set; }
		private Int16 ProxyPort { get; set; }
		private String ProxyUser { get; set; }
		private String ProxyPassword { get; set; }
		#endregion
		#region Private Methods
		/// <summary>
		/// Builds a BasicHttpBinding in Transport security mode, with timeouts in seconds and size
		/// and reader-quota limits from Configuration, UTF-8 text and streamed transfer.
		/// </summary>
		private SNCEndpoint.DataSyncSoapClient CreateEndpoint()
		{
			var oBindingEx = new System.ServiceModel.BasicHttpBinding(System.ServiceModel.BasicHttpSecurityMode.Transport);
			oBindingEx.Name = "DataSyncSoap";
			oBindingEx.CloseTimeout = System.TimeSpan.FromSeconds(Configuration.CloseTimeout);
			oBindingEx.OpenTimeout = System.TimeSpan.FromSeconds(Configuration.OpenTimeout);
			oBindingEx.ReceiveTimeout = System.TimeSpan.FromSeconds(Configuration.ReceiveTimeout);
			oBindingEx.SendTimeout = System.TimeSpan.FromSeconds(Configuration.SendTimeout);
			oBindingEx.AllowCookies = false;
			oBindingEx.BypassProxyOnLocal = false;
			oBindingEx.HostNameComparisonMode = System.ServiceModel.HostNameComparisonMode.StrongWildcard;
			oBindingEx.MaxBufferSize = Configuration.MaxBufferSize;
			oBindingEx.MaxBufferPoolSize = Configuration.MaxBufferPoolSize;
			oBindingEx.MaxReceivedMessageSize = Configuration.MaxReceivedMessageSize;
			oBindingEx.MessageEncoding = WSMessageEncoding.Text;
			oBindingEx.TextEncoding = System.Text.Encoding.UTF8;
			oBindingEx.TransferMode = System.ServiceModel.TransferMode.Streamed;
			oBindingEx.ReaderQuotas.MaxDepth = Configuration.ReaderQuota.MaxDepth;
			oBindingEx.ReaderQuotas.MaxStringContentLength = Configuration.ReaderQuota.MaxStringContentLength;
			oBindingEx.ReaderQuotas.MaxArrayLength = Configuration.ReaderQuota.MaxArrayLength;
			oBindingEx.ReaderQuotas.MaxBytesPerRead = Configuration.ReaderQuota.MaxBytesPerRead;
			oBindingEx.ReaderQuotas.MaxNameTableCharCount = Configuration.ReaderQuota.MaxNameTableCharCount;
			oBindingEx.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.None;
			oBindingEx.UseDefaultWebProxy = true;
			oBindingEx.Security.Transport.ProxyCredentialType = System.ServiceModel.HttpProxyCredentialType.None;
			oBindingEx.Security.Transport.Realm = "";
			oBindingEx.Security.Message.ClientCredentialType = System.ServiceModel.BasicHttpMessageCredentialType.UserName;
			oBindingEx.Security.Message.AlgorithmSuite = System.ServiceModel.Security.SecurityAlgorithmSuite.Default;
			if (UseProxy)
			{
				var uri = new UriBuilder(new Uri(Proxy));
				uri.Port = ProxyPort;
				oBindingEx.ProxyAddress = uri.Uri;
				oBindingEx.UseDefaultWebProxy = false;
				oBindingEx.Security.Transport.ClientCredentialType = System.ServiceModel.HttpClientCredentialType.None;
				oBindingEx.Security.Transport.ProxyCredentialType = System.ServiceModel.HttpProxyCredentialType.Basic;
			}
			var oEndpointAddress = new System.ServiceModel.EndpointAddress(HTTPURL);
			var oClient = new SNCEndpoint.DataSyncSoapClient(oBindingEx, oEndpointAddress);
			// Sets the proxy user and password as the client's user-name credentials, the only
			// credentials this method assigns.
			if (UseProxy)
			{
				oClient.ClientCredentials.UserName.UserName = ProxyUser;
				oClient.ClientCredentials.UserName.Password = ProxyPassword;
			}
			return oClient;
		}

		/// <summary>
		/// The event type and id are prefixed to the format before args are applied, so (Warning,
		/// 3, "try {0}", 2) logs "Warning, 3, try 2"; braces in format must match args or
		/// string.Format throws.
		/// </summary>
		private void ServiceProxy_TraceEvent(TraceEventType eventType, int id, string format, params object[] args)
		{
			Logger.LogIt(string.Format(string.Format("{0}, {1}, {2}", eventType, id, format), args));
		}

		/// <summary>
		/// Waits in one-second slices and runs DoEvents between them so the Windows Forms message
		/// loop keeps being pumped during the call.
		/// </summary>
		private void WaitForTask(System.Threading.Tasks.Task operation)
		{
			while (!operation.IsCompleted)
			{
				operation.Wait(1000);
				System.Windows.Forms.Application.DoEvents();
			}
			// A faulted task rethrows its AggregateException; a canceled task is not faulted, so
			// this returns and the caller's Result access throws instead.
			if (operation.IsFaulted)
				throw operation.Exception;
		}
		#endregion
		#region Public Methods
		public ReturnValues GetData(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion)
		{
			Logger.LogIt("CSync::GetData()", "", strEmail);
			ReturnValues retVal = new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
			{
				var t = client.ProvideDataAsync(strEmail, strPassword, strSyncGuid, strType, strVersion);
				WaitForTask(t);
				return t.Result.Body.ProvideDataResult;
			}));
			// Only ReturnedData is decompressed, after the reply has been wrapped.
			retVal.ReturnedData = m_compressionHelper.Decompress(retVal.ReturnedData);
			return retVal;
		}

		public ReturnValues SendData(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion, string strValue)
		{
			Logger.LogIt("CSync::SendData()", "", strEmail);
				return new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
				{
					// The trailing "0" fills strIsConfirmation; SendConfirmation makes the same
					// call with "1".
					var t = client.ReceiveDataAsync(strEmail, strPassword, strSyncGuid, strType, strVersion, m_compressionHelper.Compress(strValue), "0");
					WaitForTask(t);
					return t.Result.Body.ReceiveDataResult;
				}));
		}

		public void SetProxy(string strProxy, Int16 Port)
		{
			Proxy = strProxy;
			ProxyPort = Port;
		}

		public void SetProxySecurity(string strUser, string strPassword)
		{
			ProxyUser = strUser;
			ProxyPassword = strPassword;
		}

		public ReturnValues AuthenticatePassport(string strEmail, string strPassword)
		{
			Logger.LogIt("CSync::AuthenticatePassport()", "", strEmail);
			return new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
			{
				var t = client.AuthenticatePassportAsync(strEmail, strPassword);
				WaitForTask(t);
				return t.Result.Body.AuthenticatePassportResult;
			}));
		}

		public ReturnValues GetCompanyInfo(string strEmail, string strPassword, string strExternalCoId, string strDesktopProductId)
		{
			Logger.LogIt("CSync::GetCompanyInfo()", "", strEmail);
			return new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
			{
				var t = client.GetCompanyInfoAsync(strEmail, strPassword, strExternalCoId, strDesktopProductId);
				WaitForTask(t);
				return t.Result.Body.GetCompanyInfoResult;
			}));
		}

		public ReturnValues InitializeSync(string strEmail, string strPassword, string strCoId, string strDesktopProductId, string strExternalCoId)
		{
			Logger.LogIt("CSync::InitializeSync()", "", strEmail);
			return new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
			{
				var t = client.InitializeSyncAsync(strEmail, strPassword, strCoId, strDesktopProductId, strExternalCoId);
				WaitForTask(t);
				return t.Result.Body.InitializeSyncResult;
			}));
		}

		public ReturnValues UpdateStatus(string strEmail, string strPassword, string strSyncGuid, string strStatus)
		{
			Logger.LogIt("CSync::UpdateStatus()", "", strEmail);
			return new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
			{
				var t = client.UpdateStatusAsync(strEmail, strPassword, strSyncGuid, strStatus);
				WaitForTask(t);
				return t.Result.Body.UpdateStatusResult;
			}));
		}

		public ReturnValues SendConfirmation(string strEmail, string strPassword, string strSyncGuid, string strType, string strVersion, string strValue)
		{
			Logger.LogIt("CSync::SendConfirmation()", "", strEmail);
			return new ReturnValues(m_serviceProxy.CallServiceMethod((client) =>
			{
				var t = client.ReceiveDataAsync(strEmail, strPassword, strSyncGuid, strType, strVersion, m_compressionHelper.Compress(strValue), "1");
				WaitForTask(t);
				return t.Result.Body.ReceiveDataResult;
			}));
		}

		#endregion
		#region Configuration Properties
		private MeldevikSyncConfiguration m_config;
		/// <summary>
		/// Loads the "MeldevikSyncGroup/MeldevikSync" section on first read and falls back to a
		/// default-constructed configuration when the section is absent; setting null makes the
		/// next read load it again.
		/// </summary>
		public MeldevikSyncConfiguration Configuration
		{
			get
			{
				if (m_config == null)
				{
					m_config = (MeldevikSyncConfiguration)ConfigurationManager.GetSection("MeldevikSyncGroup/MeldevikSync");
					if (m_config == null)
						m_config = new MeldevikSyncConfiguration();
				}
				return m_config;
			}
			set
			{
				m_config = value;
			}
		}
		public String HTTPURL { get; set; }
		/// <summary>
		/// The getter reports the receive timeout only, while the setter writes the same value to
		/// both receive and send timeouts.
		/// </summary>
		public int WEBTIMEOUT
		{
			get
			{
				return Configuration.ReceiveTimeout;
			}
			set
			{
				Configuration.ReceiveTimeout = value;
				Configuration.SendTimeout = value;
			}
		}
		public Boolean UseProxy { get; set; }
		#endregion
		/// <summary>
		/// Created only by the PayloadEncoding setter; GetData, SendData and SendConfirmation use
		/// it.
		/// </summary>
		private CompressionHelper m_compressionHelper;
		private SoapServiceProxy<SNCEndpoint.DataSyncSoapClient> m_serviceProxy;
		/// <summary>
		/// Each assignment replaces the helper with a new one for that encoding; the getter returns
		/// null while no helper exists.
		/// </summary>
		public System.Text.Encoding PayloadEncoding
		{
			get
			{
				if (m_compressionHelper != null)
					return m_compressionHelper.PayloadEncoding;
				return null;
			}
			set
			{
				m_compressionHelper = new CompressionHelper(value);
			}
		}
	}
}
