using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Sage.Erp100.Common.Interfaces;

namespace Sage.Erp100.Launcher
{
	/// <summary>
	/// Event object for the BeforeNavigate2 event.
	/// </summary>
	public class BeforeNavigate2EventArgs : CancelEventArgs
	{
		/// <summary>
		/// Raised before navigation occurs in the given object (window or frame).
		/// </summary>
		/// <param name="url">URL to navigate to.</param>
		/// <param name="flags">Flags for the navigation.</param>
		/// <param name="targetFrameName">Name of the target frame.</param>
		/// <param name="postData">Data to send to the server if the
		/// HTTP POST transaction is used.</param>
		/// <param name="headers">Headers for the HTTP(S) navigation.</param>
		/// <param name="cancel">Set to true to cancel the event.</param>
		public BeforeNavigate2EventArgs(object dispatchObject, object url, object flags, object targetFrameName,
			object postData, object headers, ref bool cancel) : base(cancel)
		{
			// Cancel's starting value is copied into the base class. The raising method has to
			// copy e.Cancel back to the COM ref parameter.
			DispatchObject = dispatchObject;
			Url = url;
			Flags = flags;
			TargetFrameName = targetFrameName;
			PostData = postData;
			Headers = headers;
		}

		/// <summary>
		/// Web browser that initiated the event.
		/// </summary>
		public object DispatchObject { get; set; }

		/// <summary>
		/// URL to navigate to.
		/// </summary>
		public object Url { get; private set; }

		/// <summary>
		/// Flags for the navigation.
		/// </summary>
		public object Flags { get; private set; }

		/// <summary>
		/// Name of the target frame.
		/// </summary>
		public object TargetFrameName { get; private set; }

		/// <summary>
		/// Data to send to the server if the HTTP
		/// POST transaction is used.
		/// Most of the time, this member is an array of
		/// bytes.
		/// </summary>
		public object PostData { get; private set; }

		/// <summary>
		/// Headers for the HTTP(S) navigation
		/// </summary>
		public object Headers { get; private set; }
	}

	/// <summary>
	/// Event object for the NavigateError event.
	/// </summary>
	public class NavigateErrorEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Raised when a binding error occurs attempting to navigate to a URL.
		/// </summary>
		/// <param name="dispatchObject">Browser that initiated this event.</param>
		/// <param name="url">URL to which the control was navigating.</param>
		/// <param name="targetFrameName">Target frame name.</param>
		/// <param name="statusCode">Navigation status code.</param>
		/// <param name="cancel">Set to true to cancel the event.</param>
		public NavigateErrorEventArgs(object dispatchObject, object url, object targetFrameName, object statusCode, ref bool cancel) : base(cancel)
		{
			DispatchObject = dispatchObject;
			Url = url;
			TargetFrameName = targetFrameName;
			StatusCode = statusCode;
		}

		/// <summary>
		/// Browser that initiated this event.
		/// </summary>
		public object DispatchObject { get; set; }

		/// <summary>
		/// URL to which the control was navigating.
		/// </summary>
		public object Url { get; private set; }

		/// <summary>
		/// Target frame name.
		/// </summary>
		public object TargetFrameName { get; private set; }

		/// <summary>
		/// Navigation status code.
		/// </summary>
		public object StatusCode { get; private set; }
	}

	/// <summary>
	/// Event object for the NewWindow3 event.
	/// </summary>
	public class NewWindowEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Raised when a new window is to be created.
		/// </summary>
		/// <param name="dispatchObject">New WebBrowser to receive the event.</param>
		/// <param name="cancel">Set to true to cancel the event.</param>
		public NewWindowEventArgs(ref object dispatchObject, ref bool cancel) : base(cancel)
		{
			// A handler may replace DispatchObject. OnNewWindow3 writes the new value back to the
			// COM ref argument.
			DispatchObject = dispatchObject;
		}

		/// <summary>
		/// New WebBrowser to receive the event.
		/// </summary>
		public object DispatchObject { get; set; }

		/// <summary>
		/// UrlContext and Url are filled by OnNewWindow3 from the NewWindow3 arguments after
		/// construction.
		/// </summary>
		public string UrlContext { get; set; }

		public string Url { get; set; }

		/// <summary>
		/// AllowPopup is never set or read inside this file.
		/// </summary>
		public bool AllowPopup { get; set; }
	}

	/// <summary>
	/// Document complete.
	/// </summary>
	public class DocumentCompleteEventArgs : EventArgs
	{
		/// <summary>
		/// Called when the HTML document associated with
		/// a window or frame has been loaded.
		/// </summary>
		/// <param name="dispatchObject">Object that initiated the event.</param>
		/// <param name="url">URL that was loaded.</param>
		public DocumentCompleteEventArgs(object dispatchObject, object url)
		{
			DispatchObject = dispatchObject;
			Url = url;
		}

		/// <summary>
		/// Object that initiated the event.
		/// </summary>
		public object DispatchObject { get; set; }

		/// <summary>
		/// URL that was loaded.
		/// </summary>
		public object Url { get; set; }
	}

	/// <summary>
	/// Navigate complete.
	/// </summary>
	public class NavigateComplete2EventArgs : DocumentCompleteEventArgs
	{
		/// <summary>
		/// Raised when navigation to a link is complete.
		/// </summary>
		/// <param name="dispatchObject">Browser that initiated the event.</param>
		/// <param name="url">URL which was navigated too.</param>
		public NavigateComplete2EventArgs(object dispatchObject, object url) : base(dispatchObject, url)
		{
		}
	}

	/// <summary>
	/// Command state change event.
	/// </summary>
	public class CommandStateChangeEventArgs : EventArgs
	{
		/// <summary>
		/// Raised when the enabled state of a command changes.
		/// </summary>
		/// <param name="command">Command that changed. See DWebBrowserEvents2 for a list of commands.</param>
		/// <param name="enable">Indicates if the command is now enabled or disabled.</param>
		public CommandStateChangeEventArgs(long command, ref bool enable)
		{
			Command = command;
			Enable = enable;
		}

		/// <summary>
		/// Command that changed.
		/// </summary>
		public long Command { get; set; }

		/// <summary>
		/// Indicates if the command is now enabled or disabled.
		/// </summary>
		public bool Enable { get; set; }
	}

	/// <summary>
	/// Title change event.
	/// </summary>
	public class TitleChangeEventArgs : EventArgs
	{
		/// <summary>
		/// Raised when the title of the document changes.
		/// </summary>
		/// <param name="title">New title of the document.</param>
		public TitleChangeEventArgs(string title)
		{
			Title = title;
		}

		/// <summary>
		/// New title of the document.
		/// </summary>
		public string Title { get; private set; }
	}

	/// <summary>
	/// Extended web browser control.
	/// </summary>
	public class ExtendedWebBrowser : WebBrowser
	{
		/// <summary>
		/// Title of the html document
		/// </summary>
		public event EventHandler<TitleChangeEventArgs> TitleChange;

		/// <summary>
		/// Raised when a child window sends a destroy notice through WM_PARENTNOTIFY, unless the
		/// control is being disposed.
		/// </summary>
		public event EventHandler SelfClose;

		/// <summary>
		/// Before a new page is navigated too.
		/// </summary>
		public event EventHandler<BeforeNavigate2EventArgs> BeforeNavigate2;

		/// <summary>
		/// New window event.
		/// </summary>
		public event EventHandler<NewWindowEventArgs> NewWindow3;

		/// <summary>
		/// Document loaded event.
		/// </summary>
		public event EventHandler<DocumentCompleteEventArgs> DocumentComplete;

		/// <summary>
		/// Page loaded event.
		/// </summary>
		public event EventHandler<NavigateComplete2EventArgs> NavigateComplete2;

		/// <summary>
		/// Navigation error event.
		/// </summary>
		public event EventHandler<NavigateErrorEventArgs> NavigateError;

		/// <summary>
		/// Page download completed event.
		/// </summary>
		public event EventHandler DownloadComplete;

		/// <summary>
		/// Started downloading page event.
		/// </summary>
		public event EventHandler DownloadBegin;

		/// <summary>
		/// CommandStateChange event.
		/// </summary>
		public event EventHandler<CommandStateChangeEventArgs> CommandStateChange;

		/// <summary>
		/// Overriding WndProc to prevent Internet Explorer popup windows from displaying which theoretically bypasses the NewWindow3 event.
		/// </summary>
		protected override void WndProc(ref Message m)
		{
			// Parent notify messages go to DefWndProc and skip the base WebBrowser handling. A
			// destroy notice outside Dispose raises SelfClose instead.
			if (m.Msg == 0x0210) // WM_PARENTNOTIFY
			{
				if (!_isDisposing)
				{
					if (m.WParam.ToInt32() == 2) // WM_DESTROY
					{
						SelfClose?.Invoke(this, new EventArgs());
						return;
					}
				}
				DefWndProc(ref m);
			}
			else
			{
				base.WndProc(ref m);
			}
		}

		/// <summary>
		/// Set only while Dispose runs, so child destroy notices caused by our own teardown do not
		/// raise SelfClose.
		/// </summary>
		private bool _isDisposing;
		protected override void Dispose(bool disposing)
		{
			// This is a workaround to get around an exception when WebBrowser is disposed on a
			// non-UI thread
			if (InvokeRequired)
			{
				// When called off the UI thread, disposal is posted to the control's thread and
				// this call returns before disposal has happened.
				BeginInvoke(new DisposeDelegate(Dispose), disposing);
				return;
			}
			_isDisposing = true;
			try
			{
				base.Dispose(disposing);
			}
			finally
			{
				_isDisposing = false;
			}
		}
		private delegate void DisposeDelegate(bool disposing);

		/// <summary>
		/// This is null when the ActiveX instance is not created or does not implement
		/// IWebBrowser2.
		/// </summary>
		public object Application => (ActiveXInstance as IWebBrowser2)?.Application;

		//COM connection point cookie
		private AxHost.ConnectionPointCookie _cookie;
		//Our events helper class
		private WebBrowserExtendedEvents _events;

		/// <summary>
		/// Create event sink helper classes for the web browser component.
		/// </summary>
		protected override void CreateSink()
		{
			//MAKE SURE TO call the base class or the normal events won't fire
			base.CreateSink();

			// The sink is tied to the IWebBrowserEvents2 connection point of the ActiveX instance.
			// The cookie is kept so DetachSink can disconnect it.
			_events = new WebBrowserExtendedEvents(this);
			_cookie = new AxHost.ConnectionPointCookie(ActiveXInstance, _events, typeof(IWebBrowserEvents2));
		}

		/// <summary>
		/// Dispose event sink helper classes.
		/// </summary>
		protected override void DetachSink()
		{
			try
			{
				// Base DetachSink always runs, even when no cookie was made or Disconnect throws.
				if (null == _cookie)
				{
					return;
				}
				_cookie.Disconnect();
				_cookie = null;
			}
			finally
			{
				base.DetachSink();
			}
		}

		// Raises the DocumentCompleted event.
		protected void OnDocumentComplete(object dispatchObject, object url)
		{
			DocumentComplete?.Invoke(this, new DocumentCompleteEventArgs(dispatchObject, url));
		}

		// Raises the NavigateError event.
		protected void OnNavigateError(object dispatchObject, object url, object targetFrameName, object statusCode, ref bool cancel)
		{
			// When nothing is subscribed, cancel is left as COM passed it.
			var eventDelegate = NavigateError;
			if (eventDelegate == null)
			{
				return;
			}
			var e = new NavigateErrorEventArgs(dispatchObject, url, targetFrameName, statusCode, ref cancel);
			eventDelegate(this, e);
			// The handler's decision is written back so COM sees the cancel.
			cancel = e.Cancel;
		}

		// Raises the NavigateComplete2 event.
		protected void OnNavigateComplete2(object dispatchObject, object url)
		{
			NavigateComplete2?.Invoke(this, new NavigateComplete2EventArgs(dispatchObject, url));
		}

		// Raises the TitleChange event.
		protected void OnTitleChange(string title)
		{
			TitleChange?.Invoke(this, new TitleChangeEventArgs(title));
		}

		// Raises the NewWindow3 event.
		protected void OnNewWindow3(ref object dispatchObject, ref bool cancel, uint dwFlags, string bstrUrlContext, string bstrUrl)
		{
			var eventDelegate = NewWindow3;
			if (eventDelegate == null)
			{
				return;
			}
			var e = new NewWindowEventArgs(ref dispatchObject, ref cancel)
			{
				UrlContext = bstrUrlContext,
				Url = bstrUrl
			};
			eventDelegate(this, e);
			cancel = e.Cancel;
			// Returning the possibly replaced dispatch object lets a handler give COM its own
			// browser for the new window.
			dispatchObject = e.DispatchObject;
		}

		// Raises the BeforeNavigate2 event.
		protected void OnBeforeNavigate2(object dispatchObject, object url, object flags, object targetFrameName, object postData, object headers, ref bool cancel)
		{
			var eventDelegate = BeforeNavigate2;
			if (eventDelegate == null)
			{
				return;
			}
			var e = new BeforeNavigate2EventArgs(dispatchObject, url, flags, targetFrameName, postData, headers, ref cancel);
			eventDelegate(this, e);
			cancel = e.Cancel;
		}

		// Raises the DownloadBegin event.
		protected void OnDownloadBegin()
		{
			DownloadBegin?.Invoke(this, EventArgs.Empty);
		}

		// Raises the DownloadComplete event.
		protected void OnDownloadComplete()
		{
			DownloadComplete?.Invoke(this, EventArgs.Empty);
		}

		// Raises the CommandStateChange event.
		protected void OnCommandStateChange(long command, ref bool enable)
		{
			// The enable flag is passed by ref only to fill the event args. A handler's change to
			// Enable does not reach back to the caller.
			CommandStateChange?.Invoke(this, new CommandStateChangeEventArgs(command, ref enable));
		}


		/// <summary>
		/// DWebBrowserEvents2 interface Connection Point.
		/// </summary>
		private class WebBrowserExtendedEvents : StandardOleMarshalObject, IWebBrowserEvents2
		{
			/// <summary>
			/// StandardOleMarshalObject makes COM calls into this sink marshal through the standard
			/// proxy, so events reach the browser on its own thread.
			/// </summary>
			private readonly ExtendedWebBrowser _browser;

			/// <summary>
			/// Default constructor.
			/// </summary>
			/// <param name="browser">Browser control which raised the events.</param>
			public WebBrowserExtendedEvents(ExtendedWebBrowser browser)
			{
				_browser = browser;
			}

			/// <summary>
			/// Event called when the title of the webbrowser is changed
			/// </summary>
			/// <param name="title">New title of the document.</param>
			public void TitleChange(string title)
			{
				_browser.OnTitleChange(title);
			}

			/// <summary>
			/// Started a download operation.
			/// </summary>
			public void DownloadBegin()
			{
				_browser.OnDownloadBegin();
			}

			/// <summary>
			/// End page download operation.
			/// </summary>
			public void DownloadComplete()
			{
				_browser.OnDownloadComplete();
			}

			/// <summary>
			/// Webbrowser control is about to navigate to a new page.
			/// </summary>
			public void BeforeNavigate2(object dispatchObject, ref object url, ref object flags, ref object targetFrameName, ref object postData, ref object headers, ref bool cancel)
			{
				// The ref arguments are passed on by value, so handlers cannot change the URL,
				// flags, frame, post data or headers. Only cancel flows back.
				_browser.OnBeforeNavigate2(dispatchObject, url, flags, targetFrameName, postData, headers, ref cancel);
			}

			/// <summary>
			/// Error navigating to a URL.
			/// </summary>
			public void NavigateError(object dispatchObject, ref object url, ref object targetFrameName, ref object statusCode, ref bool cancel)
			{
				_browser.OnNavigateError(dispatchObject, url, targetFrameName, statusCode, ref cancel);
			}

			/// <summary>
			/// A New window is about to be created.
			/// </summary>
			public void NewWindow3(ref object dispatchObject, ref bool cancel, uint dwFlags, string bstrUrlContext, string bstrUrl)
			{
				_browser.OnNewWindow3(ref dispatchObject, ref cancel, dwFlags, bstrUrlContext, bstrUrl);
			}

			/// <summary>
			/// A HTML document inside a window or frame is loaded.
			/// </summary>
			public void DocumentComplete(object dispatchObject, ref object url)
			{
				_browser.OnDocumentComplete(dispatchObject, url);
			}

			/// <summary>
			/// Webbrowser control completed the navigation to a new url.
			/// </summary>
			public void NavigateComplete2(object dispatchObject, ref object url)
			{
				_browser.OnNavigateComplete2(dispatchObject, url);
			}

			/// <summary>
			/// A command state changed (forward, back).
			/// </summary>
			public void CommandStateChange(long command, bool enable)
			{
				// Here enable is a plain parameter, so nothing set by a handler returns to COM.
				_browser.OnCommandStateChange(command, ref enable);
			}
		}
	}
}
