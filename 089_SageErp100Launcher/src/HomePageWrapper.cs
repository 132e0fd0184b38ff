using log4net;
using System;
using System.IO;
using System.Net.Sockets;
using System.Threading.Tasks;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;

namespace Sage.Erp100.Launcher
{
	/// <summary>
	/// Local and remote home page addresses; starts a background reachability check of the remote
	/// address as soon as it is constructed.
	/// </summary>
	public class HomePageWrapper : IHomePage
	{
		private readonly ILog   _log;
		private readonly string _local;
		private readonly string _remote;
		private volatile bool   _online;
		private          Task   _checkOnline;
		private          readonly object _lock = new object();

		private async Task CheckRemote()
		{
			// Milliseconds allowed for the TCP connect, so an unreachable host delays WaitFor by
			// about 1.5 s at most.
			const int TimeoutValue = 1500;
			
			await Task.Run(() =>
			{
				// Starts false so an empty or unparsable address, or any failure, reports offline.
				_online = false;
				try
				{
					Uri uri;
					
					// ---- try to initialize a new Uri with the address string.
					if (string.IsNullOrWhiteSpace(_remote) || !Uri.TryCreate(_remote, UriKind.Absolute, out uri))
						return;

					// MAIN LOGIC: test local connection first!
					if (uri.IsFile)
					{
						_online = File.Exists(uri.LocalPath);
						return;
					}

					// Only IPv4 is tried, so a host that resolves solely to IPv6 reports offline.
					using (TcpClient client = new TcpClient(AddressFamily.InterNetwork))
					{
						client.LingerState = new LingerOption(true, 2);

						if (client.ConnectAsync(uri.DnsSafeHost, uri.Port).Wait(TimeoutValue))
						{
							_online = client.Connected;
						}
						// ---- taken too long, so we're stalling the load.
						else
						{
							_log?.Info($@"Failed to connect to {uri.DnsSafeHost}:{uri.Port} within the time limit ({TimeoutValue}).");
							// Caught below, so a timeout still ends as offline.
							throw new TimeoutException();
						}
					}
				}
				catch
				{
					_online = false;
				}
			}).ConfigureAwait(false);
		}

		public HomePageWrapper(ILog logger, string local, string remote)
		{
			_log   = logger;
			// Trailing slashes are trimmed on both addresses so IsHomePage can compare them with
			// the caller's trimmed address.
			_local = PathingUtils.UrlFromPath(PathingUtils.ResolvePath(local ?? string.Empty).TrimEnd('/'));
			_remote = (remote ?? string.Empty).TrimEnd('/');

			_checkOnline = CheckRemote();
		}

		/// <summary>
		/// Determine whether the specified address is referring to the defined homepages.
		/// </summary>
		/// <param name="address">The address of the homepage in question.</param>
		/// <returns>true if the address refers to this Homepage wrapper, else false.</returns>
		public bool IsHomePage(string address)
		{
			// Comparison ignores case and trailing slashes; a null, empty or whitespace address is
			// never a home page.
			string cleaned = (address?.TrimEnd('/') ?? string.Empty);
			if (string.IsNullOrWhiteSpace(cleaned))
				return false;

			return string.Equals(cleaned, _local, StringComparison.OrdinalIgnoreCase) ||
			       string.Equals(cleaned, _remote, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Waits for wrapper to determine if the site is up or not.
		/// </summary>
		public void WaitFor()
		{
			// Checked again inside the lock so only one caller waits on and disposes the task;
			// later calls return at once.
			if (_checkOnline == null) return;
			lock (_lock)
			{
				if (_checkOnline == null) return;

				try
				{
					_checkOnline.Wait();
					_checkOnline.Dispose();
				}
				catch (Exception ex)
				{
					_log?.Error(@"Exception in HomePageWrapper.", ex);
				}
				finally
				{
					_checkOnline = null;
				}
			}
		}

		/// <summary>
		/// May read false until WaitFor has returned, since the check runs in the background.
		/// </summary>
		public bool IsOnline => _online;

		public string LocalUrl => _local;

		public string RemoteUrl => _remote;
	}
}
