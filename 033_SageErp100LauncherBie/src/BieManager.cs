/*
 * Coordinates explorer sessions for a launcher. QueueSession parses and stores requests,
 * StartSession opens the newest queued request as a connected explorer wrapped in a BieSession,
 * and Cleanup drops sessions that have disconnected. Sessions call back into DoLaunchTask and
 * DoNotifyCleanup, which post messages through Command.CommandHandler rather than acting directly.
 * Shared-memory task blocks created for launches are tracked here until RemoveSharedTask or
 * disposal releases them. UpdatePath records the views folder in the current user's registry.
 */
namespace Sage.Erp100.Launcher.Bie {
	using System;
	using System.Collections.Generic;
	using System.IO;
	using System.Linq;

	using Microsoft.Win32;

	using Common.Interfaces;
	using Native;

	using PathingUtils = Common.PathingUtils;

	public sealed class BieManager : IDisposable {
		private const int LaunchTaskMessage = 162;
		private const int CleanupMessage = 163;

		private readonly ILauncher _launcher;
		/// <summary>
		/// Requests waiting for StartSession. Each call takes the last one added, so queued
		/// requests start newest first.
		/// </summary>
		private readonly List<BieView> _start;
		private readonly List<BieSession> _sessions;
		private readonly List<BieSharedMemory> _sharedTasks;

		private bool _disposed;
		private bool _isAdmin;

		public BieManager(ILauncher launcher) {
			_launcher = launcher ?? throw new ArgumentNullException("launcher");

			_start = new List<BieView>();
			_sessions = new List<BieSession>();
			_sharedTasks = new List<BieSharedMemory>();
		}

		~BieManager() {
			Dispose(false);
		}

		public void Dispose() {
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Disposes every tracked shared block, logging and moving past each failure so one bad
		/// block does not stop the rest, then releases every session. Both lists are emptied in
		/// finally even if a session release throws.
		/// </summary>
		private void Close() {
			if (_disposed) {
				return;
			}

			_disposed = true;
			try {
				foreach (BieSharedMemory item in _sharedTasks) {
					try {
						item.Dispose();
					} catch (Exception ex) {
						Logger.Error(@"Exception while disposing of shared task data.", ex);
					}
				}
				_sharedTasks.Clear();

				foreach (BieSession session in _sessions) {
					session.Release();
				}
			} finally {
				_sessions.Clear();
				_start.Clear();
			}
		}

		/// <summary>
		/// Only explicit disposal does any work. A call from the finalizer returns at once and
		/// leaves sessions and shared blocks alone.
		/// </summary>
		private void Dispose(bool disposing) {
			if ((!disposing) || _disposed) {
				return;
			}

			try {
				Close();
			} finally {
				_disposed = true;
			}
		}

		internal void DoNotifyCleanup() {
			if (_disposed) {
				return;
			}

			Command.CommandHandler.PostInternal(new IntPtr(CleanupMessage), IntPtr.Zero);
		}

		/// <summary>
		/// taskId is -1 when SessionOnLaunchTask could not build its block, and such calls post
		/// nothing. AllowSetForegroundWindow(-1) lets any process take the foreground before the
		/// message carrying the task id is posted.
		/// </summary>
		internal void DoLaunchTask(int taskId) {
			if (taskId < 0 || _disposed) {
				return;
			}

			NativeMethods.AllowSetForegroundWindow(-1);
			Command.CommandHandler.PostExternal(new IntPtr(LaunchTaskMessage), new IntPtr(taskId), true);
		}

		/// <summary>
		/// Unknown ids are ignored. The block is taken out of the list before it is disposed, so a
		/// failed dispose is logged without leaving a stale entry behind.
		/// </summary>
		public void RemoveSharedTask(int id) {
			BieSharedMemory task = _sharedTasks.FirstOrDefault(item => (item.Id == id));
			if (task == null) {
				return;
			}

			try {
				_sharedTasks.Remove(task);
				task.Dispose();
			} catch (Exception ex) {
				Logger.Error(@"Failed to cleanup shared memory.", ex);
			}
		}

		public void AddSharedTask(BieSharedMemory task) {
			if (task == null) {
				throw new ArgumentNullException("task");
			}

			_sharedTasks.Add(task);
		}

		public void StartSession() {
			if (_start.Count == 0) {
				return;
			}

			BieView view = _start.LastOrDefault();
			if (view == null) {
				return;
			}

			try {
				// Without a launcher help path, the explorer gets an empty help file rather than a
				// bare file name.
				string helpPath = (string.IsNullOrEmpty(_launcher.HelpPath) ? string.Empty : Path.Combine(_launcher.HelpPath, BieCommon.HelpFile));

				ObtaNor.ExplorerClass bieExplorer = new ObtaNor.ExplorerClass {
					Title = string.Format(@"{0} {1}", _launcher.Title, BieCommon.Title),
					HelpFile = helpPath
				};
				// Connect runs before the BieSession is built, so the event subscription starts on
				// a connected explorer. If Connect throws, no session is added.
				bieExplorer.Connect(BieCommon.Product, view.User, view.Password, view.Company);

				_sessions.Add(new BieSession(this, bieExplorer));

				// An empty parameter string is passed as Type.Missing, which leaves the optional
				// COM argument omitted.
				if (string.IsNullOrEmpty(view.Parameters)) {
					bieExplorer.LoadView(string.Empty, view.View, Type.Missing);
				} else {
					bieExplorer.LoadView(string.Empty, view.View, view.Parameters);
				}

				NativeMethods.AllowSetForegroundWindow(-1);
				// Admin is applied only here, so changing it later affects only sessions started
				// afterward.
				bieExplorer.Admin = _isAdmin;
				bieExplorer.BringToFront();
			} catch (Exception ex) {
				_launcher.Logger.Error(@"BIE StartSession failure.", ex);
			} finally {
				// The request is removed from the queue even on failure, so a failing view is not
				// retried by the next call.
				_start.Remove(view);
			}
		}

		public void QueueSession(string viewName, string user, string password, string company) {
			if (string.IsNullOrEmpty(viewName)) {
				throw new ArgumentNullException("viewName");
			}

			// Example: "Sales;p=1" gives view "Sales" and parameters "p=1". A name with no ';'
			// (pos -1) or starting with ';' (pos 0) is dropped without error.
			int pos = viewName.IndexOf(';');
			if (pos < 1) {
				return;
			}

			string view = viewName.Substring(0, pos);
			string param = viewName.Substring(pos + 1);

			BieView bieView = new BieView {
				View = view,
				Parameters = param,
				Company = company,
				User = user,
				Password = password
			};

			_start.Add(bieView);
		}

		public void UpdatePath(string path) {
			// Trim throws on a null path. An empty path falls back to the installation folder only
			// when its last segment matches the product code and the views folder under it exists.
			// A given path gets the views subfolder appended without an existence check.
			string p = path.Trim();
			if (string.IsNullOrEmpty(p)) {
				string sbod = (PathingUtils.Mas90 ?? string.Empty);
				if (Path.GetFileName(sbod).Equals(BieCommon.Product, StringComparison.OrdinalIgnoreCase)) {
					p = Path.Combine(sbod, BieCommon.Path);

					if (!Directory.Exists(p)) {
						p = string.Empty;
					}
				}
			} else {
				p = Path.Combine(p, BieCommon.Path);
			}

			if (string.IsNullOrEmpty(p)) {
				return;
			}

			using (RegistryKey current = Registry.CurrentUser) {
				try {
					// CreateSubKey opens or creates the key under the current user. A failure to
					// write is logged, not thrown.
					using (RegistryKey u = current.CreateSubKey(BieCommon.RegistryPath, RegistryKeyPermissionCheck.ReadWriteSubTree)) {
						if (u == null) {
							return;
						}

						u.SetValue(BieCommon.RegistryValue, p, RegistryValueKind.String);
					}
				} catch (Exception ex) {
					_launcher.Logger.Error(@"Failed to update the BIE views path.", ex);
				}
			}
		}

		/// <summary>
		/// Rebuilds the same list object, keeping only sessions that are not yet Disconnected.
		/// </summary>
		public void Cleanup() {
			List<BieSession> sessions = _sessions.Where(s => !s.Disconnected).ToList();
			
			_sessions.Clear();
			_sessions.AddRange(sessions);
		}

		public bool Admin {
			get { return _isAdmin; }
			set { _isAdmin = value; }
		}

		public IntPtr WindowHandle => _launcher.WindowHandle;

	    public log4net.ILog Logger => _launcher.Logger;
	}
}
