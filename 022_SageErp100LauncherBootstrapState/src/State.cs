namespace Sage.Erp100.Launcher.BootstrapState
{
	using System;
	using System.ComponentModel;
	using System.IO;
	using System.Reflection;
	using System.Runtime.CompilerServices;
	using Newtonsoft.Json;

	/// <summary>Implements a container for bootstrap state information</summary>
	public class State : INotifyPropertyChanged
	{
		private string _oldLauncher;
		private string _newLauncher;
		private int _browserEmulation;
		private int _selection;
		private bool _locked;

		public State()
		{
			// The resolver is added on every construction, including the states built during
			// deserialization, so handlers pile up.
			AppDomain.CurrentDomain.AssemblyResolve += AssemblyResolve;
		}

		public State(bool loadSettings)
		{
			AppDomain.CurrentDomain.AssemblyResolve += AssemblyResolve;
			// Passing false skips loading, leaving fields null or zero.
			if (loadSettings) this.Load();
		}

		public event PropertyChangedEventHandler PropertyChanged;

		public string OldLauncher
		{
			get => _oldLauncher;

			set
			{
				_oldLauncher = value;
				OnPropertyChanged();
			}
		}

		public string NewLauncher
		{
			get => _newLauncher;

			set
			{
				_newLauncher = value;
				OnPropertyChanged();
			}
		}

		public int Selection
		{
			get => _selection;

			set
			{
				_selection = value;
				OnPropertyChanged();
			}
		}

		public int BrowserEmulation
		{
			get => _browserEmulation;

			set
			{
				_browserEmulation = value;
				OnPropertyChanged();
			}
		}

		public bool Locked
		{
			get => _locked;

			set
			{
				_locked = value;
				OnPropertyChanged();
			}
		}

		/// <summary>Loads of the state or set the defaults</summary>
		/// <remarks>The state is searched for first in the Lorvovia personal area, then in the working folder.</remarks>
		/// <remarks>If no state is found the defaults are applied in memory</remarks>
		public void Load()
		{
			// Load the individuals states
			var personalPath = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), StateDefaults.Path),
				StateDefaults.FileName);
			State personal;
			try
			{
				personal = File.Exists(personalPath) ? Load(personalPath) : default;
			}
			catch
			{
				personal = default;
			}

			personalPath = Path.Combine(GetWorkingPath(), StateDefaults.FileName);
			State local;
			try
			{
				local = File.Exists(personalPath) ? Load(personalPath) : default;
			}
			catch
			{
				local = default;
			}

			// Built-in defaults apply only when neither file exists or both failed to load.
			if ((local == null) && (personal == null))
			{
				_oldLauncher = StateDefaults.OldLauncher;
				_newLauncher = StateDefaults.NewLauncher;
				_browserEmulation = StateDefaults.BrowserEmulation;
				_selection = StateDefaults.Selection;
				_locked = StateDefaults.Locked;
			}
			else
			{
				// When both files load, the higher browser emulation value wins; every other
				// setting comes from the personal file.
				if ((personal != null) && (local != null) && (personal.BrowserEmulation < local.BrowserEmulation))
					personal.BrowserEmulation = local.BrowserEmulation;

				// Personal settings take precedence over the launcher folder settings when both
				// exist.
				var merged = personal ?? local;
				_oldLauncher = merged.OldLauncher;
				_newLauncher = merged.NewLauncher;
				_browserEmulation = merged.BrowserEmulation;
				_selection = merged.Selection;
				_locked = merged.Locked;
			}
		}

		public void Save()
		{
			var sagePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), StateDefaults.Path);
			var fileName = Path.Combine(sagePath, StateDefaults.FileName);
			// The documents subfolder is created on first save; the file is always overwritten,
			// not appended.
			if (!Directory.Exists(sagePath)) Directory.CreateDirectory(sagePath);

			using (var sw = new StreamWriter(fileName, false))
			{
				var json = JsonConvert.SerializeObject(this);
				sw.Write(json);
			}
		}

		/// <summary>
		/// Locked is left unchanged, so a reset keeps the lock flag.
		/// </summary>
		public void Reset()
		{
			_oldLauncher = StateDefaults.OldLauncher;
			_newLauncher = StateDefaults.NewLauncher;
			_browserEmulation = StateDefaults.BrowserEmulation;
			_selection = StateDefaults.Selection;
		}

		/// <summary>Load inside our directory as this is not the standard directory</summary>
		private static Assembly AssemblyResolve(object sender, ResolveEventArgs args)
		{
			// Only the simple name is used, so any version of the requested assembly found in the
			// launcher folder is loaded.
			var name = new AssemblyName(args.Name).Name;
			var filePath = Path.Combine(GetWorkingPath(), name + ".dll");
			return File.Exists(filePath) ? Assembly.LoadFrom(filePath) : null;
		}

		/// <summary>Raise the property changed event</summary>
		/// <param name="propertyName">Name of the property</param>
		private void OnPropertyChanged([CallerMemberName] string propertyName = null)
		{
			var handler = PropertyChanged;
			handler?.Invoke(this, new PropertyChangedEventArgs(propertyName));
		}

		/// <summary>Obtain the launch path equivalent to the 2016 version so that updated launchers can replace older versions</summary>
		private static string GetWorkingPath()
		{
			var ub = new UriBuilder(Assembly.GetExecutingAssembly().CodeBase);
			var path = Path.GetDirectoryName(Uri.UnescapeDataString(ub.Path));
			// Any folder not named launcher is swapped for a sibling launcher folder under the
			// same parent, so the path always ends in the launcher folder.
			if (!string.IsNullOrEmpty(path) && !path.EndsWith(@"\launcher", StringComparison.OrdinalIgnoreCase))
				path = $@"{Directory.GetParent(path)}\launcher";
			return path;
		}

		private static State Load(string fileName)
		{
			try
			{
				using (var sr = new StreamReader(fileName))
				{
					return JsonConvert.DeserializeObject<State>(sr.ReadToEnd());
				}
			}
			catch (Exception)
			{
				// An unreadable or malformed file yields no state, so the other file or the
				// defaults apply.
				return null;
			}
		}
	}
}
