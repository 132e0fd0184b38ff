/*
 * Watches a shared favorites JSON file and raises OnChanged with its parsed items whenever the
 * file's last-write time changes. The constructor maps the given folder to a "favorites"
 * subfolder, creates it when missing and tests write access with a self-deleting temp file.
 * StartWatching combines a polling timer with a FileSystemWatcher. Both feed WatcherCheckState,
 * which compares the stored write time under one lock and queues NotifyChanges on the thread pool.
 * Update runs the caller's write under the same lock and records the new time, so the caller's own
 * writes don't raise OnChanged.
 */
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Native;
using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;

namespace Sage.Erp100.Launcher
{
	/// <summary>
	/// Payload of OnChanged; Items is an empty list when the file is blank or whitespace.
	/// </summary>
	public class FavoritesEventArgs : EventArgs
	{
		public List<FavoriteElement> Items { get; set; }
	}

	public sealed class PublicFavoriteWatcher : IDisposable
	{
		private readonly string _publicFavorite;
		private readonly string _folder;
        private readonly bool   _writeable;
        private          FileSystemWatcher _watcher;
		private          Timer             _timer;
		/// <summary>
		/// Last write time seen for the file; it is set to -1 after a read fails with IOException,
		/// so the next check normally sees a difference and retries.
		/// </summary>
		private          long              _lastWrite;
		private          readonly object   _lock = new object();
		private          bool              _disposed;
		private          bool              _watching;

		private void InitializeWatcher()
		{
			// The watcher is made only when the folder exists; otherwise the timer polls alone,
			// and WatcherCheckState adds the watcher once the file's time is no longer -1.
			if (Directory.Exists(_folder))
			{
				_watcher = new FileSystemWatcher(_folder)
				{
					Filter = @"public.favorites.json",
					NotifyFilter = NotifyFilters.FileName | NotifyFilters.Size | NotifyFilters.LastWrite
				};
				_watcher.Changed += OnWatcherChanged;
				_watcher.Created += OnWatcherChanged;
				_watcher.Deleted += OnWatcherChanged;
				_watcher.EnableRaisingEvents = true;
			}
		}

		private void NotifyChanges()
		{
			ElementSerializer serializer = new ElementSerializer(typeof(FavoriteElement));

			try
			{
				// An empty or whitespace-only file is still reported, as an empty list.
				string ret = FileUtils.ReadRetry(_publicFavorite, 5, 100);
				if (string.IsNullOrWhiteSpace(ret))
				{
					OnChanged?.Invoke(this, new FavoritesEventArgs { Items = new List<FavoriteElement>() });
				}
				else
				{
					// With TypeNameHandling.Auto, type names in the JSON are read only where they
					// differ from the declared type, and they are resolved through the
					// ElementSerializer set as binder.
					var items = JsonConvert.DeserializeObject<List<FavoriteElement>>(
						ret,
						new JsonSerializerSettings
						{
							TypeNameHandling = TypeNameHandling.Auto,
							SerializationBinder = serializer
						});

					OnChanged?.Invoke(this, new FavoritesEventArgs { Items = items });
				}
			}
			catch (IOException)
			{
				// Only IOException is handled here.
				lock (_lock)
					_lastWrite = -1L;
			}
		}

		private void WatcherCheckState()
		{
			lock (_lock)
			{
				// The time is read and compared under the lock, so a concurrent Update can't slip
				// in between the comparison and the store.
				long write = NativeMethods.GetFileLastWriteTime(_publicFavorite);
				if (write != -1L && _watcher == null)
				{
					InitializeWatcher();
				}

				if (_lastWrite != write)
				{
					_lastWrite = write;
					// With no subscribers the new time is still stored, so a later subscriber is
					// not told about this change.
					if (OnChanged != null)
						Task.Run(NotifyChanges);
				}
			}
		}

		private void OnWatcherChanged(object sender, FileSystemEventArgs e) => WatcherCheckState();

		private void OnWatcherTimer(object state) => WatcherCheckState();

		private void Dispose(bool disposing)
		{
			// Does nothing on a repeat call or when disposing is false.
			if (_disposed || !disposing) return;
			try
			{
				StopWatching();
			}
			finally
			{
				_disposed = true;
			}
		}

		public PublicFavoriteWatcher(string folder)
		{
			// A null or empty folder throws outside the try below, so the exception reaches the
			// caller.
			if (string.IsNullOrEmpty(folder))
				throw new DirectoryNotFoundException();

			// ChangeExtension with null strips ".json". Example: "C:\Shared" gives the folder
			// "C:\Shared\favorites" and the file "C:\Shared\favorites\public.favorites.json".
			var actual = Path.Combine(folder, Path.ChangeExtension(@"favorites.json", null));
			try
			{
				if (!Directory.Exists(folder))
					throw new DirectoryNotFoundException();
				if (!Directory.Exists(actual))
				{
					Directory.CreateDirectory(actual);
				}

				// Creating a random file that is deleted on close proves write access; exception
				// types other than the two caught below escape the constructor.
				using (File.Create(Path.Combine(actual, Path.GetRandomFileName()), 1, FileOptions.DeleteOnClose)) { }
				_writeable = true;
			}
			catch (DirectoryNotFoundException)
			{
				_writeable = false;
			}
			catch (UnauthorizedAccessException)
			{
				_writeable = false;
			}

			_folder = actual;
			_publicFavorite = Path.Combine(actual, @"public.favorites.json");
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		/// <summary>
		/// Start monitoring the specified folder
		/// </summary>
		public void StartWatching()
		{
			// Restarting is allowed because the existing timer and watcher are torn down first.
			StopWatching();
			try
			{
				// Seeding the time means a file that already exists is not reported on the first
				// tick.
				_lastWrite = NativeMethods.GetFileLastWriteTime(_publicFavorite);
				// The first poll runs after 500 ms, then one runs every 1000 ms.
				_timer = new Timer(OnWatcherTimer, null, 500, 1000);
				InitializeWatcher();
			}
			finally
			{
				// Set even if setup throws, so StopWatching can still release whatever was
				// created.
				_watching = true;
			}
		}

		/// <summary>
		/// Stops monitoring the folder
		/// </summary>
		public void StopWatching()
		{
			if (!_watching) return;
			try
			{
				_timer?.Dispose();
				if (_watcher != null)
				{
					// The handlers are detached before disposal, so this watcher stops calling
					// into WatcherCheckState.
					_watcher.Changed -= OnWatcherChanged;
					_watcher.Created -= OnWatcherChanged;
					_watcher.Deleted -= OnWatcherChanged;
					_watcher.Dispose();
				}
			}
			finally
			{
				// Cleared in finally, so the state resets even if a Dispose call throws.
				_timer = null;
				_watcher = null;
				_watching = false;
			}
		}

		/// <summary>
		/// Caution! Performs action delegate by suspending for the duration of the action. 
		/// Updates file state after complete.
		/// </summary>
		/// <param name="updateAction">Action will run suspended until it completes.</param>
		public void Update(Action updateAction)
		{
			lock (_lock)
			{
				// The action runs while the lock is held, which blocks the timer and watcher
				// checks until it returns.
				updateAction?.Invoke();
				// Recording the time after the write makes the next check see no change, so the
				// caller's own edit raises no OnChanged.
				_lastWrite = NativeMethods.GetFileLastWriteTime(_publicFavorite);
			}
		}
		
		public event EventHandler<FavoritesEventArgs> OnChanged;

		/// <summary>
		/// Value returns state of watcher.
		/// </summary>
		public bool Watching => _watching;

		/// <summary>
		/// Value returns whether folder is writeable by caller.
		/// </summary>
		public bool IsFolderWriteable => _writeable;
	}
}
