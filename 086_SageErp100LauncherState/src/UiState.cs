using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.IO;
using Newtonsoft.Json;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;

namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Represents the user interface state
    /// </summary>
    public class UiState : IUIState, System.ComponentModel.INotifyPropertyChanged
    {
        #region Fields

        private ApplicationState _appState;
        private ApplicationState _detailState;
        private RegistryState _registryGroup;
        private NavPaneState _navPane;
        private GroupState _webGroup;
        private GroupState _moduleGroup;
        private GroupState _favoriteGroup;
        private GroupState _recentGroup;
        private RibbonState _ribbon;
        private List<string> _webAddresses;
        private int _webAddressIndex;
        private readonly bool _nonSubscription;
        private bool _alphaSortModules;
        private bool _alphaSortMenus;
        private bool _alphaSortTasks;
        private bool _statusBar;
        private bool _showFavorites;
        private bool _showWebContent;
        private bool _showRecent;
        private bool _fullScreen;
        private bool _toolBarMode;
        private bool _normalRibbonMinimized;
        private bool _toolbarRibbonMinimized;
        private bool _legacyWeb;
        private bool _edgeDefaultContextMenus;
        private int _loggingLevel;
        private int _tasksWidth;
        private int _navWidth;
        private int _enableDelay;
        private int _scale;
        private int _recentItems;
        private string _skinName;

        #endregion Fields

        /// <summary>
        /// Initializes a new instance of the <see cref="UiState" /> class
        /// </summary>
        public UiState(bool loadState = false, bool nonSubscription = false)
        {
            // Defaults are set before Load so that a missing or empty state file leaves a complete
            // state.
            _navPane = new NavPaneState();
            _skinName = UiStateDefaults.SkinName;
            _enableDelay = UiStateDefaults.EnableDelay;
            // Set before any loaded value passes through the restricting getters, so the limits
            // hold from the start.
            _nonSubscription = nonSubscription;
            _statusBar = true;
            _showFavorites = true;
            _showWebContent = true;
            _showRecent = true;
            _normalRibbonMinimized = false;
            // Toolbar mode starts with the ribbon minimized and normal mode with it expanded, each
            // kept apart.
            _toolbarRibbonMinimized = true;
            // Within the 0 to 3 range that LoggingLevel enforces.
            _loggingLevel = 1;
            // -1 marks no current web address while the list is still null.
            _webAddressIndex = -1;
            _tasksWidth = 280;
            _navWidth = 230;
            _webAddresses = null;
            _toolBarMode = false;
            _legacyWeb = false;
            _edgeDefaultContextMenus = true;
            _scale = 0;
            // Twelve recent items are kept unless the saved file sets another count.
            _recentItems = 12;
            _detailState = new ApplicationState();
            _appState = new ApplicationState();
            _webGroup = new GroupState(0);
            _moduleGroup = new GroupState(1);
            _favoriteGroup = new GroupState(2);
            _recentGroup = new GroupState(3);
            _ribbon = new RibbonState();
            // Loading is left to the caller so that a default state can be built without touching
            // the user file.
            if (loadState)
            {
                Load();
            }
        }

        #region Methods

        /// <summary>
        /// Save the current state
        /// </summary>
        public void Save()
        {
            // Overwrites the file, not appends, so each save holds exactly one JSON object.
            using (var file = new StreamWriter(Path.Combine(PathingUtils.User, UiStateDefaults.FileName), false))
            {
                // Serializes through the public properties, so restricted values such as StatusBar
                // are written as the getters return them; RegistryGroup is left out by JsonIgnore.
                var text = JsonConvert.SerializeObject(this);
                file.Write(text);
            }
        }

        /// <summary>
        /// Restores the previous state
        /// </summary>
        public void Load()
        {
            // A missing file is not an error; the defaults from the constructor stay.
            var file = Path.Combine(PathingUtils.User, UiStateDefaults.FileName);
            if (!File.Exists(file))
            {
                return;
            }
            using (var text = new StreamReader(file))
            {
                // Deserializing builds a second UiState with loadState false, so this does not
                // recurse; an empty file gives null and keeps the defaults.
                var savedState = JsonConvert.DeserializeObject<UiState>(text.ReadToEnd());
                if (savedState == null)
                {
                    return;
                }
                // Fields are copied directly, so no PropertyChanged event fires for any loaded
                // value.
                _navPane = savedState.NavPane;
                _alphaSortModules = savedState.AlphaSortModules;
                _alphaSortMenus = savedState.AlphaSortMenus;
                _alphaSortTasks = savedState.AlphaSortTasks;
                _skinName = savedState.SkinName;
                _enableDelay = savedState.EnableDelay;
                _statusBar = savedState.StatusBar;
                // A missing property in the file leaves the temporary's constructor default here,
                // for example a null list or a fresh group state.
                _webAddresses = savedState.WebAddresses;
                _webAddressIndex = savedState.WebAddressIndex;
                _webGroup = savedState.WebGroup;
                _scale = savedState.Scale;
                _recentItems = savedState.RecentItems;
                _toolBarMode = savedState.ToolBarMode;
                _legacyWeb = savedState.LegacyWeb;
                _edgeDefaultContextMenus = savedState.EdgeDefaultContextMenus;
                _moduleGroup = savedState.ModuleGroup;
                _favoriteGroup = savedState.FavoriteGroup;
                _recentGroup = savedState.RecentGroup;
                _tasksWidth = savedState.TasksWidth;
                _navWidth = savedState.NavWidth;
                _ribbon = savedState.Ribbon;
                _fullScreen = savedState.FullScreen;
                // Window bounds come back as stored; ApplicationState.Load checks them against the
                // screens later.
                _appState = savedState.AppState;
                _detailState = savedState.DetailState;
                _loggingLevel = savedState.LoggingLevel;
                _showFavorites = savedState.ShowFavorites;
                _showWebContent = savedState.ShowWebContent;
                _showRecent = savedState.ShowRecent;
                _toolbarRibbonMinimized = savedState.ToolbarRibbonMinimized;
                _normalRibbonMinimized = savedState.NormalRibbonMinimized;
            }
        }

        /// <summary>
        /// Raises the PropertyChanged event
        /// </summary>
        /// <param name="propertyName">The property name</param>
        private void OnPropertyChanged(string propertyName)
        {
            // A snapshot of the handler is read once, so an unsubscribe on another thread cannot
            // cause a null call.
            PropertyChanged?.Invoke(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
        }

        #endregion Methods

        #region INotifyPropertyChanged Members

        /// <summary>
        /// INotifyPropertyChanged interface member
        /// </summary>
        public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

        #endregion INotifyPropertyChanged Members

        #region Properties

        /// <summary>
        /// Gets or sets the application form state
        /// </summary>
        public ApplicationState AppState
        {
            get { return _appState; }
            set
            {
                _appState = value;
                OnPropertyChanged("AppState");
            }
        }

        /// <summary>
        /// Gets or sets the menu form state
        /// </summary>
        public ApplicationState DetailState
        {
            get { return _detailState; }
            set
            {
                _detailState = value;
                OnPropertyChanged("DetailState");
            }
        }

        /// <summary>
        /// Gets or sets the ribbon state
        /// </summary>
        public RibbonState Ribbon
        {
            get { return _ribbon; }
            set
            {
                _ribbon = value;
                OnPropertyChanged("Ribbon");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the status bar is shown
        /// </summary>
        public bool StatusBar
        {
            // In non-subscription mode the status bar always shows and cannot be turned off.
            get { return _nonSubscription || _statusBar; }
            set
            {
                // The stored value is forced to true in that mode, so a later save keeps it on.
                _statusBar = _nonSubscription || value;
                OnPropertyChanged("StatusBar");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether legacy mode for web content is enabled
        /// </summary>
        public bool LegacyWeb
        {
            get { return _legacyWeb; }
            set
            {
                _legacyWeb = value;
                OnPropertyChanged("LegacyWeb");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether default context menus are enabled on the embedded web content
        /// </summary>
        public bool EdgeDefaultContextMenus
        {
            get { return _edgeDefaultContextMenus; }
            set
            {
                _edgeDefaultContextMenus = value;
                OnPropertyChanged("EdgeDefaultContextMenus");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the toolbar mode is used
        /// </summary>
        public bool ToolBarMode
        {
            get { return _toolBarMode; }
            set
            {
                _toolBarMode = value;
                OnPropertyChanged("ToolBarMode");
            }
        }

        /// <summary>
        /// Gets or sets the scale in which the launcher is to run
        /// </summary>
        public int Scale
        {
            // Unlike most properties, setting the scale raises no PropertyChanged.
            get { return _scale; }
            set { _scale = value; }
        }

        /// <summary>
        /// Gets or sets the number of recent items to retain
        /// </summary>
        public int RecentItems
        {
            get { return _recentItems; }
            set
            {
                _recentItems = value;
                OnPropertyChanged("RecentItems");
            }
        }

        /// <summary>
        /// Gets or sets the navigation pane state
        /// </summary>
        public NavPaneState NavPane
        {
            get { return _navPane; }
            set
            {
                _navPane = value;
                OnPropertyChanged("NavPane");
            }
        }

        /// <summary>
        /// Gets or sets the last web addresses visited
        /// </summary>
        public List<string> WebAddresses
        {
            // May be null until an address list is loaded or set; readers must allow for that.
            get { return _webAddresses; }
            set { _webAddresses = value; }
        }

        /// <summary>
        /// Gets or sets the index of the web address currently being viewed
        /// </summary>
        public int WebAddressIndex
        {
            get { return _webAddressIndex; }
            set { _webAddressIndex = value; }
        }

        /// <summary>
        /// Gets or sets the web nav group state
        /// </summary>
        public GroupState WebGroup
        {
            get { return _webGroup; }
            set
            {
                _webGroup = value;
                OnPropertyChanged("WebGroup");
            }
        }

        /// <summary>
        /// Gets or sets the modules nav group state
        /// </summary>
        public GroupState ModuleGroup
        {
            get { return _moduleGroup; }
            set
            {
                _moduleGroup = value;
                OnPropertyChanged("ModuleGroup");
            }
        }

        /// <summary>
        /// Gets or sets the favorites nav group state
        /// </summary>
        public GroupState FavoriteGroup
        {
            get { return _favoriteGroup; }
            set
            {
                _favoriteGroup = value;
                OnPropertyChanged("FavoriteGroup");
            }
        }

        /// <summary>
        /// Gets or sets the recent nav group state
        /// </summary>
        public GroupState RecentGroup
        {
            get { return _recentGroup; }
            set
            {
                _recentGroup = value;
                OnPropertyChanged("RecentGroup");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the application will launch into full screen mode
        /// </summary>
        public bool FullScreen
        {
            get { return _fullScreen; }
            set
            {
                _fullScreen = value;
                OnPropertyChanged("FullScreen");
            }
        }

        /// <summary>
        /// Gets or sets the navigation pane width
        /// </summary>
        public int NavWidth
        {
            get { return _navWidth; }
            set
            {
                _navWidth = value;
                OnPropertyChanged("NavWidth");
            }
        }

        /// <summary>
        /// Gets or sets the tasks pane width
        /// </summary>
        public int TasksWidth
        {
            get { return _tasksWidth; }
            set
            {
                _tasksWidth = value;
                OnPropertyChanged("TasksWidth");
            }
        }

        /// <summary>
        /// Gets or sets the skin name
        /// </summary>
        public string SkinName
        {
            // Non-subscription mode always reports the default skin, whatever the file holds.
            get { return _nonSubscription ? UiStateDefaults.SkinName : _skinName; }
            set
            {
                _skinName = _nonSubscription ? UiStateDefaults.SkinName : value;
                OnPropertyChanged("SkinName");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the modules are drawn in alphabetical order
        /// </summary>
        public bool AlphaSortModules
        {
            // Alphabetical sorting is always off in non-subscription mode; the same rule applies
            // to menus and tasks.
            get { return !_nonSubscription && _alphaSortModules; }
            set
            {
                _alphaSortModules = !_nonSubscription && value;
                OnPropertyChanged("AlphaSortModules");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the menus are drawn in alphabetical order by caption
        /// </summary>
        public bool AlphaSortMenus
        {
            get { return !_nonSubscription && _alphaSortMenus; }
            set
            {
                _alphaSortMenus = !_nonSubscription && value;
                OnPropertyChanged("AlphaSortMenus");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the tasks are drawn in alphabetical order by caption
        /// </summary>
        public bool AlphaSortTasks
        {
            get { return !_nonSubscription && _alphaSortTasks; }
            set
            {
                _alphaSortTasks = !_nonSubscription && value;
                OnPropertyChanged("AlphaSortTasks");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the favorites are drawn in the current order (as stored)
        /// </summary>
        public bool ShowFavorites
        {
            get { return _showFavorites; }
            set
            {
                _showFavorites = value;
                OnPropertyChanged("ShowFavorites");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the web menu is shown
        /// </summary>
        public bool ShowWebContent
        {
            get { return _showWebContent; }
            set
            {
                _showWebContent = value;
                OnPropertyChanged("ShowWebContent");
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether the "recent" menu is to be displayed
        /// </summary>
        public bool ShowRecent
        {
            get { return _showRecent; }
            set
            {
                _showRecent = value;
                OnPropertyChanged("ShowRecent");
            }
        }

        /// <summary>
        /// Ribbon minimized state kept for normal mode; no change notification.
        /// </summary>
        public bool NormalRibbonMinimized
        {
            get
            {
                return _normalRibbonMinimized;
            }

            set
            {
                _normalRibbonMinimized = value;
            }
        }

        /// <summary>
        /// Ribbon minimized state kept for toolbar mode; no change notification.
        /// </summary>
        public bool ToolbarRibbonMinimized
        {
            get
            {
                return _toolbarRibbonMinimized;
            }

            set
            {
                _toolbarRibbonMinimized = value;
            }
        }

        /// <summary>
        /// Gets or sets the tasks/modules enable delay (in milliseconds)
        /// </summary>
        public int EnableDelay
        {
            get { return _enableDelay; }
            set
            {
                _enableDelay = value;
                OnPropertyChanged("EnableDelay");
            }
        }

        /// <summary>
        /// Gets or sets the logging level
        /// </summary>
        public int LoggingLevel
        {
            get { return _loggingLevel; }
            // Clamped to 0 to 3; for example 7 is stored as 3 and -2 as 0.
            set { _loggingLevel = value < 0 ? 0 : value > 3 ? 3 : value; }
        }

        /// <summary>
        /// Left out of the JSON file, since it is read from the registry on first use and never
        /// saved.
        /// </summary>
        [JsonIgnore]
        public RegistryState RegistryGroup
        {
            // Created lazily, so the registry is only read when this property is first asked for.
            get { return _registryGroup ?? (_registryGroup = new RegistryState()); }
            set
            {
                _registryGroup = value;
            }
        }

        #endregion Properties
    }
}
