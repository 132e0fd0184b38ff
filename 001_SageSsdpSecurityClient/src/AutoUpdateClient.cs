using System;
using System.Collections.Generic;
using System.IO;
using System.Security;
using System.Net;
using System.Net.Sockets;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;
using System.Threading;
using System.Web.Services;
using System.Web.Services.Protocols;
using System.Windows.Forms;
using System.Xml.Serialization;

using Sage.Ssdp.Security.Client.Sdk;
using Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS;
using ICSharpCode.SharpZipLib.Zip;


namespace Sage.Ssdp.Security.Client
{
	/// <summary>
	/// COM clients receive the events through CallBackEventInterface, whose members must match the
	/// event names ProgressUpdated, DownloadCompleted and LogMessage.
	/// </summary>
	[ProgId("Sage.Ssdp.Security.Client.AutoUpdateClient")]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("94BB802A-C498-410A-8796-547DFC07106A")]
	[ComSourceInterfaces(typeof(CallBackEventInterface))]
	public class AutoUpdateClient : Control, IAutoUpdateService, IDisposable
	{
		#region Private Fields

		
		/// <summary>
		/// The lock objects are static while the dictionaries belong to each instance, so every
		/// AutoUpdateClient in the process shares these two locks. No code path holds both at once.
		/// </summary>
		static object _sharedSyncRoot = new object();
		static object _raisedEventsSyncRoot = new object();

		//
		// Proxy ControlProperties
		//
		[ComVisible(false)]		
		private bool _useProxy = false;
		[ComVisible(false)]		
		private bool _useDefaultProxy = true;
		[ComVisible(false)]		
		private bool _useDefaultProxyCredentials = true;
		[ComVisible(false)]		
		private string _proxyAddress = string.Empty;
		[ComVisible(false)]		
		private string _proxyCredentialUsername = string.Empty;
		[ComVisible(false)]		
		private string _proxyCredentialPassword = string.Empty;
		[ComVisible(false)]		
		private string _proxyCredentialDomain = string.Empty;		
		//
		// Basic Control Properties
		//
		[ComVisible(false)]		
		private string _updateServiceUri = "https://updates.example/au/services/UpdateService";
		[ComVisible(false)]		
		private string _downloadDir = string.Empty;
		[ComVisible(false)]		
		private int _checkTimeout = 30000;
		[ComVisible(false)]		
		private int _connectTimeout = 10000;
		[ComVisible(false)]		
		private int _downloadActivityTimeout = 60000;
		//
		// Control State State
		//
		[ComVisible(false)]		
		private Dictionary<string, SoftwareUpdateReference> _lastestUpdates = new Dictionary<string, SoftwareUpdateReference>();
		[ComVisible(false)]		
		private Dictionary<int, DownloadReference> _downloads = new Dictionary<int, DownloadReference>();
		[ComVisible(false)]		
		private Dictionary<int, System.Collections.Generic.Queue<EventArgs>> _raisedEvents = new Dictionary<int, Queue<EventArgs>>();


		#endregion

		#region Events

		public event AutoUpdateEvents.ProgressUpdatedEventTarget ProgressUpdated;
		public event AutoUpdateEvents.DownloadCompletedEventTarget DownloadCompleted;
		public event AutoUpdateEvents.LogMessageEventTarget LogMessage;

		#endregion

		#region Constructors / Destructors

		/// <summary>
		/// The handle is created at construction so that Invoke can marshal events raised on
		/// background threads onto the creating thread. Without a handle InvokeRequired returns
		/// false and handlers would run on the worker thread.
		/// </summary>
		public AutoUpdateClient()
		{			
			//Required to ensure that the control will be completely initialized
			this.CreateHandle();

			// This is a static setting, so it turns off the cross-thread check for every control
			// in the process, not just this one.
			Control.CheckForIllegalCrossThreadCalls = false;
		}



		/// <summary>
		/// Finalization only destroys the window handle. Dispose(bool) does no other cleanup, and
		/// errors from DestroyHandle are swallowed.
		/// </summary>
		~AutoUpdateClient()
		{
			this.Dispose(false);
		}

		private bool isDisposed=false;
		protected void Dispose(bool disposing)
		{
			if(disposing)
			{
			}
			try { this.DestroyHandle(); }
			catch{}
			isDisposed=true;
		}

		public void Dispose()
		{
			this.Dispose(true);
			System.GC.SuppressFinalize(this);
		}

		#endregion

		#region Public Properties

		//
		// Proxy Configuration
		//
		/// <summary>
		/// Gets or sets a value indicating whether a proxy is used to connect to the update service and download files.
		/// </summary>
		public bool UseProxy { get { return _useProxy; } set { _useProxy = value; } }
		/// <summary>
		/// Gets or sets a value indicating whether the default proxy is used to connect to the updates service and download files. 
		/// </summary>
		public bool UseDefaultProxy { get { return _useDefaultProxy; } set { _useDefaultProxy = value; } }
		/// <summary>
		/// Gets or sets a value indicating whether the default credentials to the proxy server are used when accessing the proxy. 
		/// </summary>
		public bool UseDefaultProxyCredentials { get { return _useDefaultProxyCredentials; } set { _useDefaultProxyCredentials = value; } }
		/// <summary>
		/// Gets or sets the URI of the proxy.
		/// </summary>
		public string ProxyAddress { get { return _proxyAddress; } set { _proxyAddress = value; } }
		/// <summary>
		/// Gets or sets the user name used when accessing the proxy.
		/// </summary>
		public string ProxyCredentialUsername { get { return _proxyCredentialUsername; } set { _proxyCredentialUsername = value; } }
		/// <summary>
		/// Gets or sets the password used when accessing the proxy.
		/// </summary>
		public string ProxyCredentialPassword { internal get { return _proxyCredentialPassword; } set { _proxyCredentialPassword = value; } }
		/// <summary>
		/// Gets or sets the domain name of the user used in credentials when accessing the proxy server.
		/// </summary>
		public string ProxyCredentialDomain { get { return _proxyCredentialDomain; } set { _proxyCredentialDomain = value; } }
		//
		// Update Service Properties
		//
		/// <summary>
		/// Gets or sets the URI of the Update Service to use for checking for updates
		/// </summary>
		public string UpdateServiceUri { get { return _updateServiceUri; } set { _updateServiceUri = value; } }
		/// <summary>
		/// Gets or sets the length of time, in milliseconds, before a Check for Update request times out. This does not apply to the download of the routines. 
		/// </summary>
		public int CheckTimeout { get { return _checkTimeout; } set { _checkTimeout = value; } }
		/// <summary>
		/// Gets or sets the length of time, in milliseconds, before a connection will stop trying to connect before throwing an error
		/// </summary>
		public int ConnectTimeout { get { return _connectTimeout; } set { _connectTimeout = value; } }
		/// <summary>
		/// Gets or sets the length of time, in milliseconds, before a download will time out. This applies to the time without activity of downloading the routines. 
		/// </summary>
		public int DownloadActivityTimeout { get { return _downloadActivityTimeout; } set{ _downloadActivityTimeout = value; } }
		/// <summary>
		/// Gets or sets directory that new routines should be downloaded to and unpacked.
		/// </summary>
		public string DownloadDir 
		{ 
			get { return _downloadDir ;} 
			set 
			{
				_downloadDir = value;
				// A null value throws here. "C:\Updates" is stored as "C:\Updates\", so paths
				// built later by plain concatenation land inside the directory.
				if(!_downloadDir.EndsWith("\\"))_downloadDir += "\\";
			}
		}

		#endregion

		#region Public Methods

		//
		// Update Checking
		//
		/// <summary>
		/// Processes construction of a CheckForUpdates message to the Update service returns the response
		/// <param name="productId">A string representing the Product ID (example Accountants_Pro) of the desired application to check</param>
		/// <param name="versionId">A string representing the Version ID (As an example 12.0.0) of the desired application to check</param>	
		/// <returns>Returns the response from the check for updates. If the SoftwareUpdates[] is equal to null or has arity 0, no updates are available.</returns>
		/// </summary>	
		public ISoftwareUpdate[] CheckForUpdates(string productId, string versionId)
		{
			if(string.IsNullOrEmpty(productId))
			{ 
				throw new ArgumentException("ProductID");
			}
			if(string.IsNullOrEmpty(versionId))
			{
				throw new ArgumentException("VersionID");
			}

		
			IApplicationInstall app = new AppInstall();
			app.ProductId = productId;
			app.VersionId = versionId;

			return CheckForUpdatesEx(app);
		}


		/// <summary>
		/// Processes construction of a CheckForUpdates message to the Update service returns the response
		/// <param name="applicationInstall">An instance of IApplicationInstall that has been populated with information corresponding to the client application</param>
		/// <returns>Returns the response from the check for updates. If the SoftwareUpdates[] is equal to null or has arity 0, no updates are available.</returns>
		/// </summary>
		public ISoftwareUpdate[] CheckForUpdatesEx(IApplicationInstall applicationInstall)
		{
			if(applicationInstall == null)
			{
				throw new ArgumentNullException("AppInstall");
			}

			// Failures of the service call are returned inside the response, so on error this
			// yields that response's Updates rather than throwing.
			return this.CheckForUpdate(applicationInstall).Updates;
		}



		//
		// Download and Verification of routines
		//

		/// <summary>
		/// Downloads the desired update as specified by the product ID and version ID.
		/// <returns> Returns a integer id representing the request. This id is required when listening to download events.</returns>
		/// </summary>	
		public int DownloadUpdate(ISoftwareUpdate update)
		{
			if(update == null) 
			{
				throw new ArgumentNullException("Update");
			}

			return this.DownloadUpdateInternal(update, false);
		}

		/// <summary>
		/// Downloads the desired update as specified by the product ID and version ID Asynchronously.
		/// Events should be subscribed to to process the completion or progress of the download.
		/// <returns> Returns a integer id representing the request. This id is required when listening to download events.</returns>		
		/// </summary>
		public int DownloadUpdateAsync(ISoftwareUpdate update)
		{
			if(update == null) 
			{
				throw new ArgumentNullException("Update");
			}

			return this.DownloadUpdateInternal(update, true);
		}


		/// <summary>
		/// Gets the download link of the desired update.
		/// <returns> Returns the URI the update file can be downloaded from.</returns>
		/// </summary>	
		public string DownloadFileURI(ISoftwareUpdate update)
		{
			if(update == null) 
			{
				throw new ArgumentNullException("Update");
			}


			SoftwareUpdate upd =	this.ResolveSoftwareUpdate(update);
		
			return upd.UpdateFile.DownloadLink.URI;
			
		}


		public string VerifyAndUnpack(ISoftwareUpdate update, string fileName)
		{
			// Returns an empty string on success and error text otherwise. fileName is taken
			// relative to DownloadDir.
			string errorMessage="";
			SoftwareUpdate su = null;
			if(update == null) 
				throw new ArgumentNullException("update");
			if(string.IsNullOrEmpty(fileName))
			{
				throw new ArgumentException("filename");
			}
			// A lookup failure is reported as text rather than thrown, like every other failure in
			// this method.
			try
			{
				su = this.ResolveSoftwareUpdate(update);
			}			
			catch(Exception)
			{
				this.OnMessage("No record matching this download can be located.");
				this.OnMessage("Please ensure a check for updates has been performed before calling VerifyAndUnpack");

				string null_payload_message = "The integrity of the download cannot be verified. Please ensure a check for updates has been performed before calling VerifyAndUnpack";
				
				return null_payload_message;
			}

			if(su==null) return "Could not resolve software update";
				
			try
			{
				string certificate_string = su.UpdateFile.DownloadVerification.Signature;

				this.OnMessage("Principal X.509 signature: " + certificate_string);
				
				fileName = _downloadDir + fileName;

				long size =su.UpdateFile.FileSize;

				ZipFile zf = new ZipFile(fileName);
				
				SignedZip rzf = new SignedZip(zf);
				rzf.SetOutputDirectory(_downloadDir);
				rzf.SetPrincipalsSignature(certificate_string);
				FileStream fs = null;
				
				try
				{
					fs = rzf.GetFile();
					this.OnMessage(fileName + " verfied successfully");
					errorMessage="";
				}
				catch(SecurityException secEx)
				{
					errorMessage = "SecurityException: " + fileName + " " + secEx.Message;
					this.OnMessage("SecurityException: " + fileName + " " + secEx.Message);					
					if(rzf!=null)
					{
						try
						{
							// When the signature check fails, the file extracted into the download
							// directory is removed as well.
							if(System.IO.File.Exists(_downloadDir+rzf.GetFileName()))
							{
								System.IO.File.Delete(_downloadDir+rzf.GetFileName());
							}
						}
						catch(Exception delEx)
						{

						}
					}
				}
				catch(FileNotFoundException fnf)
				{
					errorMessage = "FileNotFoundException :" + fileName + " " + fnf.Message;
					this.OnMessage("FileNotFoundException :" + fileName + " " + fnf.Message);
				}
				catch(Exception ex)
				{
					errorMessage = "Exception: " + fileName + " " + ex.Message;
					this.OnMessage("Exception: " + fileName + " " + ex.Message);
					if(ex.InnerException!=null)
					{
						this.OnMessage("\tMore information: " + ex.InnerException.Message);
					}
				}
				finally
				{
					
					if(fs!=null)
					{
						fs.Close();
						fs.Dispose();
					}
					// The archive is closed before the delete below so that the file is no longer
					// held open when it is removed.
					if(zf!=null)
					{
						zf.Close();
					}

					// An empty errorMessage means success. Any failure inside the verification
					// block deletes the downloaded archive.
					if(!string.IsNullOrEmpty(errorMessage))
					{
						try
						{
							System.IO.File.Delete(fileName);
						}
						catch(Exception ex){}
					}
				}
			}
			catch(Exception ex)
			{								
				errorMessage="General Exception :  " + ex.Message;
				this.OnMessage("Unknown error: " + ex.Message);
			}
			return errorMessage;
		}

		//
		// Update Checking
		//
		/// <summary>
		/// Processes construction of a CheckForUpdates message to the Update service returns the response
		/// <param name="productId">A string representing the Product ID (example Accountants_Pro) of the desired application to check</param>
		/// <param name="versionId">A string representing the Version ID (As an example 12.0.0) of the desired application to check</param>	
		/// <returns>Returns the response from the check for updates. If the SoftwareUpdates[] is equal to null or has arity 0, no updates are available.</returns>
		/// </summary>	
		public ICheckForUpdateResponse CheckForUpdatesWithFeeds(string productId, string versionId, DateTime date)
		{
			if(string.IsNullOrEmpty(productId))
			{ 
				throw new ArgumentException("ProductID");
			}
			if(string.IsNullOrEmpty(versionId))
			{
				throw new ArgumentException("VersionID");
			}
		
			IApplicationInstall app = new AppInstall();
			app.ProductId = productId;
			app.VersionId = versionId;

			return this.CheckForUpdatesExWithFeeds(app, date);
		}

		/// <summary>
		/// Processes construction of a CheckForUpdates message to the Update service returns the response
		/// <param name="applicationInstall">An instance of IApplicationInstall that has been populated with information corresponding to the client application</param>
		/// <returns>Returns the response from the check for updates. If the SoftwareUpdates[] is equal to null or has arity 0, no updates are available.</returns>
		/// </summary>
		public ICheckForUpdateResponse CheckForUpdatesExWithFeeds(IApplicationInstall applicationInstall, DateTime date)
		{
			if(applicationInstall == null)
			{
				throw new ArgumentNullException("AppInstall");
			}

			IAttribute[] atrs = applicationInstall.Attributes;
			string dateString = "";

			if(atrs==null)atrs = new IAttribute[]{};
			
			{
			  // Only the year is compared, so any date in DEFAULT_DATE's year or later is kept as
			  // given.
			  if(date.Year < DEFAULT_DATE.Year)
			  {
				date = DEFAULT_DATE;
			  }
			}

			{

				
				TimeZone localZone = TimeZone.CurrentTimeZone;

				
				date = localZone.ToUniversalTime(date);

				
				// The string is built from the UTC value without zero padding: month 3, day 5,
				// hour 8 and minute 7 give "3/5/yyyy 8:7", where yyyy is the year.
				dateString =date.Month + "/" + date.Day + "/" + date.Year + " " + date.Hour + ":" + date.Minute;
			}


			IAttribute[] newAtrs  = new IAttribute[atrs.Length+1];
			for(int i=0;i<atrs.Length;++i)
			{
				newAtrs[i] = atrs[i];
			}

			
			Attribute attr = new Attribute();
			attr.Key = "SSDPattrrequest";
			attr.Value = dateString;

			newAtrs[atrs.Length] = attr;
			
			// The caller's object is changed in place. Each call appends another SSDPattrrequest
			// attribute, so reusing the same instance sends one more per call.
			applicationInstall.Attributes = newAtrs;

			return CheckForUpdate(applicationInstall);
		}


		/// <summary>
		/// Cancels a download using the request id provided by the DownloadUpdate or DownloadUpdateAsync method.
		/// </summary>
		/// <param name="requestId"></param>
		public void CancelDownload(int requestId)
		{
			lock(_sharedSyncRoot)
			{
				if(_downloads.ContainsKey(requestId))
				{
					// Unknown ids, including those of finished downloads, are ignored.
					_downloads[requestId].Downloader.Cancel();
				}
			}
		}

		#endregion

		#region Private Methods		

		private int DownloadUpdateInternal(ISoftwareUpdate update, bool async)
		{
			if(update == null)
			{
				throw new Exception("Update is not specified.");
			}
			if(string.IsNullOrEmpty(this.DownloadDir))
			{
				throw new Exception("Download directory is not specified.");
			}
			
			SoftwareUpdate resolvedUpdate = this.ResolveSoftwareUpdate(update);

			int requestId = GetNewRequestId();			

			this.OnMessage("Initializing download.");
			
			UpdateDownloader dl = new UpdateDownloader(this.GetProxy(), resolvedUpdate, this.DownloadDir, this.ConnectTimeout, requestId);
			
			// Both dictionaries get their entry before the handlers are attached and the thread
			// starts. dl_Message, dl_ProgressUpdated and dl_Complete drop the events of an id
			// that is not registered, or no longer is.
			lock(_sharedSyncRoot)
			{
				// The caller's own update object is stored, not resolvedUpdate, so event handlers
				// receive the same instance the caller passed in.
				_downloads.Add(requestId, new DownloadReference(update, dl));
			}

			lock(_raisedEventsSyncRoot)
			{				
				_raisedEvents.Add(requestId, new Queue<EventArgs>());
			}

			dl.Message += new AutoUpdateEvents.InternalLogMessageEventTarget(dl_Message);
			dl.ProgressUpdated += new AutoUpdateEvents.InternalProgressUpdatedEventTarget(dl_ProgressUpdated);
			dl.Complete += new AutoUpdateEvents.InternalDownloadCompletedEventTarget(dl_Complete);
						

			System.Threading.Thread bgThread = new System.Threading.Thread(new System.Threading.ThreadStart(dl.StartDownload));			
			bgThread.IsBackground = true;
			bgThread.Start();

			if(async)
			{
				ParameterizedThreadStart startProcess = new ParameterizedThreadStart(ProcessDownloadEvents);
				Thread t = new Thread(startProcess);
				t.IsBackground = true;
				t.Start(requestId);
			}
			else
			{		
				// In synchronous mode this blocks the calling thread until completion or timeout.
				// By the time the id is returned its entries have been removed, so CancelDownload
				// with it finds nothing.
				this.ProcessDownloadEvents(requestId);
			}

			return requestId;
		}


		#region Download Events Processing

		/// <summary>
		/// state is the int request id passed from DownloadUpdateInternal.
		/// </summary>
		private void ProcessDownloadEvents(object state)
		{
			int command = (int) state;
			bool processingComplete = false;
			DateTime timeOutTime = DateTime.UtcNow.AddMilliseconds(_downloadActivityTimeout);

			while(!processingComplete)
			{
				EventArgs receivedEvent = null;

				Queue<EventArgs> q = _raisedEvents[command];

				EventArgs[] args = null;

				// All queued events are drained into a local array under the lock and raised after
				// it is released. Handlers that Invoke onto the owning thread or call
				// CancelDownload therefore never run while _raisedEventsSyncRoot is held.
				lock(_raisedEventsSyncRoot)
				{
					if(q.Count > 0)
					{
						args = new EventArgs[q.Count];
						
						for(int i=0;i<args.Length;++i)
						{
							args[i] = _raisedEvents[command].Dequeue();
						}
					}
				}

				if(args != null)
				{
					// The activity deadline restarts whenever any batch arrives. With the default
					// 60000 ms, a download that raises nothing for a minute is reported as failed.
					timeOutTime = DateTime.UtcNow.AddMilliseconds(_downloadActivityTimeout);

					for(int i=0;i<args.Length;++i)
					{
											
						receivedEvent = args[i];							
						if(receivedEvent is EventArgs<DlMessage>)
						{
							this.OnMessage(((EventArgs<DlMessage>)receivedEvent).EventData.LogMessage);
						}				
						else if(receivedEvent is EventArgs<DlProgressUpdated>)
						{
							EventArgs<DlProgressUpdated> args2 = (EventArgs<DlProgressUpdated>)receivedEvent;
							this.OnProgressUpdated(command, args2.EventData.Progress, args2.EventData.BytesReceived);
						}
						else if(receivedEvent is EventArgs<DlDownloadCompleted>)
						{
							EventArgs<DlDownloadCompleted> args2 = (EventArgs<DlDownloadCompleted>)receivedEvent;
							this.OnDownloadCompleted(command, args2.EventData.Success, args2.EventData.Message);
							processingComplete=true;
						}
					}
				}
				if(timeOutTime < DateTime.UtcNow)
				{
					this.OnDownloadCompleted(command, false, "Download has timed out.");
					this.CancelDownload(command);
					processingComplete = true;
				}
				System.Threading.Thread.Sleep(10);
			}
			
			// Removal happens only after OnDownloadCompleted has run, because that method and
			// OnProgressUpdated read _downloads[requestId] to find the update instance.
			lock(_sharedSyncRoot)
			{
				_downloads.Remove(command);
			}
			lock(_raisedEventsSyncRoot)
			{
				_raisedEvents.Remove(command);
			}

			
		}


		private int GetNewRequestId()
		{
			// A fresh Random seeded from TickCount means calls within the same tick draw the same
			// first value. The loop redraws only while that value is already a key in _downloads.
			Random rnd = new System.Random(System.Environment.TickCount);
			// Next's upper bound is exclusive, so ids range from 1 to Int32.MaxValue - 1 and 0 is
			// never issued.
			int rId = rnd.Next(1, Int32.MaxValue);
			bool containsKey = false;
			lock(_sharedSyncRoot)
			{
				containsKey = _downloads.ContainsKey(rId);
			}

			while(containsKey)
			{
				rId = rnd.Next(1, Int32.MaxValue);
				lock(_sharedSyncRoot)
				{
					containsKey = _downloads.ContainsKey(rId);
				}
			}

			return rId;
		}

		#endregion
				
		[ComVisible(false)]				
		private void dl_Message(EventArgs<DlMessage> args)
		{
			lock(_raisedEventsSyncRoot)
			{
				Queue<EventArgs> q;
				if(_raisedEvents.TryGetValue(args.EventData.RequestId, out q)) q.Enqueue(args);
			}
		}
		[ComVisible(false)]				
		private void dl_ProgressUpdated(EventArgs<DlProgressUpdated> args)
		{
			lock(_raisedEventsSyncRoot)
			{
				Queue<EventArgs> q;
				if(_raisedEvents.TryGetValue(args.EventData.RequestId, out q)) q.Enqueue(args);
			}
		}
		[ComVisible(false)]				
		private void dl_Complete(EventArgs<DlDownloadCompleted> args)
		{
			lock(_raisedEventsSyncRoot)
			{
				Queue<EventArgs> q;
				if(_raisedEvents.TryGetValue(args.EventData.RequestId, out q)) q.Enqueue(args);
			}
		}		


		#region Update Checking

		[ComVisible(false)]				
		private ICheckForUpdateResponse CheckForUpdate(IApplicationInstall ai)
		{			
			CheckForUpdates cfu = new CheckForUpdates();

			//
			// Create Application Installation Obj
			//
			ApplicationInstallation appIn = new ApplicationInstallation();
			appIn.ProductID = ai.ProductId;
			appIn.VersionID = ai.VersionId;
			appIn.ClientID = ai.ClientId;
			appIn.OS = ai.OS;
			appIn.DetailedOS = ai.DetailedOS;
			appIn.Locale = ai.Locale;
			appIn.SerialNumber = ai.SerialNumber;
			appIn.SDKVersionID = ai.SdkVersion;


			//
			// Populate Extended OS Information if not supplied
			//
			if(string.IsNullOrEmpty(appIn.DetailedOS))
			{
				appIn.DetailedOS =System.Environment.OSVersion.VersionString;
			}
			if(string.IsNullOrEmpty(appIn.OS))
			{
				// Version 6.1 gives "Windows.6.1".
				int verSionMajor = System.Environment.OSVersion.Version.Major;
				int verSionMinor = System.Environment.OSVersion.Version.Minor;
				appIn.OS = "Windows." + verSionMajor + "." + verSionMinor;
			}

			//
			// Build Attribute array
			//
			if(ai.Attributes != null && ai.Attributes.Length > 0)
			{
				// Attributes are copied only when present. A null or empty array leaves
				// appIn.Attributes unset.
				appIn.Attributes = new Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS.Attribute[ai.Attributes.Length];				
				for(int i=0; i < ai.Attributes.Length;++i)
				{
					appIn.Attributes[i] = new Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS.Attribute();
					appIn.Attributes[i].Key = ai.Attributes[i].Key;
					appIn.Attributes[i].Value = ai.Attributes[i].Value;					
				}
			}

			//
			// Link Environment to Obj
			//			
			cfu.oApplicationInstallation = appIn;

			//
			// Perform
			//
			this.OnMessage(@"Initializing update check for " + appIn.ProductID);
			UpdateServiceSoapNotKeepAlive2 us = new UpdateServiceSoapNotKeepAlive2();
			us.Url = this.UpdateServiceUri;
			us.Timeout = this.CheckTimeout;
			us.Proxy = this.GetProxy();

			SoftwareUpdateBundle[] resultBundle = null;
			Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS.Attribute[] responseAttributes = null;
			try
			{
				Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS.CheckForUpdatesResponse wsResp = us.CheckForUpdates(cfu);
				resultBundle = wsResp.SoftwareUpdateBundle;
				responseAttributes = wsResp.Attributes;

				this.OnMessage("Response received from update service...." );

				//
				// Clear Cache 
				//				
				lock(_sharedSyncRoot)
				{
					// The cache is cleared only after the service has answered, so a failed check
					// keeps the previous updates and a successful one replaces them. Downloads and
					// verification can only use updates from the latest successful check.
					this._lastestUpdates.Clear();
				}

				this.OnMessage("Processing response..." );
				CheckForUpdatesResponse resp = new CheckForUpdatesResponse();
				List<SoftwareUpdateFile> responseUpdates = new List<SoftwareUpdateFile>();
				if(resultBundle != null && resultBundle.Length > 0) 
				{
					foreach(SoftwareUpdateBundle b in resultBundle)
					{
						SoftwareUpdate[] wsUpdates = b.SoftwareUpdate;																			

						foreach(SoftwareUpdate wsu in wsUpdates)
						{
							SoftwareUpdateFile apiUpdate = new SoftwareUpdateFile(b.Name, wsu);						
							SoftwareUpdateReference su = new SoftwareUpdateReference(apiUpdate, wsu);

							//
							// Cache 
							//						
							lock(_sharedSyncRoot)
							{
								// Dictionary.Add throws on a duplicate key. That lands in the
								// general catch below and leaves the cache holding only the
								// entries added so far.
								_lastestUpdates.Add(GetUpdateKey(wsu), su);
							}
							
							this.OnMessage("Received update :" + apiUpdate.FriendlyName);						
							responseUpdates.Add(apiUpdate);
						}
					}

					// Updates is assigned only when the service returned bundles, and Feeds only
					// when it returned attributes.
					resp.Updates = responseUpdates.ToArray();					
				}

				List<Attribute> responseAttributes2 = new List<Attribute>();

				if(responseAttributes != null && responseAttributes.Length > 0) 
				{
					foreach(Sage.Ssdp.Security.Client.Sdk.CheckForUpdatesWS.Attribute b in responseAttributes)
					{
						Attribute ra2 = new Attribute();
						ra2.Key = b.Key;
						ra2.Value = b.Value;						
						this.OnMessage("Received feed :" + ra2.Key);						
						responseAttributes2.Add(ra2);

					}

					resp.Feeds = responseAttributes2.ToArray();					
				}
				

				this.OnMessage("Processed response..." );
				return resp;
			}
			catch(SoapException ex)
			{
				this.OnMessage("Check unsuccessful: " + ex.Message);
				return new CheckForUpdatesResponse(ex);
			}
			catch(WebException ex)
			{
				this.OnMessage("Check unsuccessful: " + ex.Message);
				return new CheckForUpdatesResponse(ex);
			}
			catch(Exception ex)
			{							
				this.OnMessage("Check unsuccessful: " + ex.Message);
				return new CheckForUpdatesResponse(ex);
			}

		}

		private SoftwareUpdate ResolveSoftwareUpdate(ISoftwareUpdate update)
		{	
			SoftwareUpdateReference r = null;
			lock(_sharedSyncRoot)
			{				
				if(_lastestUpdates != null)
				{
					_lastestUpdates.TryGetValue(GetUpdateKey(update), out r);
				}
			}
			
			if(r == null) 
			{
				// Callers receive a plain Exception. VerifyAndUnpack turns it into a message,
				// while DownloadUpdate, DownloadUpdateAsync and DownloadFileURI let it propagate.
				throw new Exception("Software update specified can not be found in cached list of updates.");
			}

			return r.WsInstance;
		}

		#endregion
				
		private IWebProxy GetProxy()
		{			
			if(!this.UseProxy) return null;

			
			//
			// Setup up the proxy server into a proxy object.
			//			
			IWebProxy p = null;
			if(this.UseDefaultProxy)
			{
				// WebRequest.DefaultWebProxy is shared across the AppDomain, so setting its
				// Credentials below affects other requests that use the default proxy.
				p = WebRequest.DefaultWebProxy;
			}
			else
			{							
				// The second argument makes local addresses bypass the proxy.
				p = new WebProxy(this.ProxyAddress, true);
			}			

			//
			// Proxy Connection Credentials
			//			
			if(this.UseDefaultProxyCredentials)
			{
				p.Credentials = CredentialCache.DefaultNetworkCredentials;
			}
			else
			{				

				p.Credentials = new NetworkCredential(this.ProxyCredentialUsername, this.ProxyCredentialPassword, this.ProxyCredentialDomain);
								

			}

			return p;
		}


		private string GetUpdateKey(ISoftwareUpdate update)
		{			
			if(update == null)
			{
				return string.Empty;
			}
			
			// This must produce the same string as the SoftwareUpdate overload below, or
			// ResolveSoftwareUpdate never finds a cached entry. The parts are joined without a
			// separator: ProductId "Acct", VersionId "12.0.0" and UpdateId "7" give "Acct12.0.07".
			return string.Format("{0}{1}{2}", update.ProductId, update.VersionId, update.UpdateId);
		}

		private string GetUpdateKey(SoftwareUpdate update)
		{						
			return string.Format("{0}{1}{2}", update.ProductID, update.VersionID, update.UpdateID);
		}

		#endregion	
		#region Event Processing

		[ComVisible(false)]				
		protected virtual void OnDownloadCompleted(int requestId, bool success, string message)
		{
			if(this.DownloadCompleted != null)
			{
				ISoftwareUpdate upd = null;					
				lock(_sharedSyncRoot)
				{
					// The instance is read under the lock and used outside it, so the handler runs
					// without holding _sharedSyncRoot.
					upd = this._downloads[requestId].Instance;
				}

				// InvokeRequired is false on the thread that owns the handle, which is where a
				// synchronous download started from that thread raises its events.
				if(!this.InvokeRequired)
				{
					this.DownloadCompleted(requestId, upd, success, message);
				}
				else
				{					
					this.Invoke(this.DownloadCompleted, new object[]{requestId, upd, success, message});
				}
			}
		}

		[ComVisible(false)]				
		protected virtual void OnProgressUpdated(int requestId, int progress, int bytesReceived)
		{
			if (this.ProgressUpdated != null)
			{			
				ISoftwareUpdate upd = null;

				lock(_sharedSyncRoot)
				{
					upd = this._downloads[requestId].Instance;
				}


				bool cancel = false;

				if(!this.InvokeRequired)
				{					
					this.ProgressUpdated(requestId, upd, progress, bytesReceived, ref cancel);					
				}
				else
				{										
					// Invoke passes arguments as an object array, and the handler's by-ref cancel
					// value is written back into slot 4, so it is read from there afterwards.
					object[] invokeArgs = new object[]{requestId, upd, progress, bytesReceived, cancel};
					this.Invoke(this.ProgressUpdated, invokeArgs);
					cancel = (bool)invokeArgs[4];
				}

				// A cancel request goes through CancelDownload to the downloader. The event loop
				// keeps running until a completion event or the timeout.
				if(cancel)
				{
					this.CancelDownload(requestId);
				}
			}			
		}

		[ComVisible(false)]										
		protected virtual void OnMessage()
		{
			if(this.LogMessage != null)
			{
				this.LogMessage(string.Empty);				
			}
		}

		[ComVisible(false)]										
		protected virtual void OnMessage(string logMessage)
		{
			if(this.LogMessage != null)
			{
				if(!this.InvokeRequired)
				{					
					this.LogMessage(logMessage);
				}
				else
				{					
					this.Invoke(this.LogMessage, new object[]{logMessage});
				}
			}
		}
		
		#endregion
		
		public static DateTime DEFAULT_DATE;
		
		/// <summary>
		/// DEFAULT_DATE is computed once, before any instance exists, by adding 1970 years to
		/// DateTime's default value.
		/// </summary>
		static AutoUpdateClient()
		{
			DateTime dt = new DateTime();
			dt = new DateTime();
			DEFAULT_DATE = dt.AddYears(1970);	
		}
	}
}
