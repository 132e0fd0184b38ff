namespace Sage.Erp100.Launcher.State
{
  /// <summary>
  /// Caches the string constants used for UiState properties
  /// </summary>
  public static class UiStateProperties
  {
    /// <summary>
    /// Current state of AlphaSortModules property
    /// </summary>
    public const string AlphaSortModules = "AlphaSortModules";

    /// <summary>
    /// Current state of AlphaSortMenus property
    /// </summary>
    public const string AlphaSortMenus = "AlphaSortMenus";

    /// <summary>
    /// Current state of AlphaSortTasks property
    /// </summary>
    public const string AlphaSortTasks = "AlphaSortTasks";

        /// <summary>
        /// Current state of FullScreen property
        /// </summary>
        public const string FullScreen = "FullScreen";

    /// <summary>
    /// Current state of ShowFavorites property
    /// </summary>
    public const string ShowFavorites = "ShowFavorites";

    /// <summary>
    /// Current state of ShowWebContent property
    /// </summary>
    public const string ShowWebContent = "ShowWebContent";

    /// <summary>
    /// Current state of ShowRecent property
    /// </summary>
    public const string ShowRecent = "ShowRecent";

        /// <summary>
        /// The save state of the application
        /// </summary>
        public const string AppState = "AppState";

        /// <summary>
        /// Expanded/collapsed state of nav bar items
        /// </summary>
        public const string DetailState = "DetailState";

        /// <summary>
        /// Current state of ToolBarMode property
        /// </summary>
        public const string ToolBarMode = "ToolBarMode";

        /// <summary>
        /// Width of Nav Pane
        /// </summary>
        public const string NavWidth = "NavWidth";

        /// <summary>
        /// Width of Task Pane
        /// </summary>
        public const string TasksWidth = "TasksWidth";

        /// <summary>
        /// Current state of SkinName property
        /// </summary>
        public const string SkinName = "SkinName";

        /// <summary>
        /// Current state of Ribbon property
        /// </summary>
        public const string Ribbon = "Ribbon";

        /// <summary>
        /// Current state of NavPane property
        /// </summary>
        public const string NavPane = "NavPane";

        /// <summary>
        /// Current state of Scale property
        /// </summary>
        public const string Scale = "Scale";

        /// <summary>
        /// Saved state of Recently Opened items
        /// </summary>
        public const string RecentItems = "RecentItems";

        /// <summary>
        /// Current state of WebAddress property
        /// </summary>
        public const string WebAddress = "WebAddress";

        /// <summary>
        /// Group constants name UI state properties like those above; each string is the key
        /// itself, so editing a value changes which saved setting is found.
        /// </summary>
        public const string WebGroup = "WebGroup";
        public const string ModuleGroup = "ModuleGroup";
        /// <summary>
        /// The key is the string value, not the constant name, so a saved setting matches only this
        /// exact text.
        /// </summary>
        public const string FavoriteGroup = "FavortieGroup";
        public const string RecentGroup = "RecentGroup";
        /// <summary>
        /// Keys below cover delay, status bar and logging level, alongside the layout and view
        /// settings above.
        /// </summary>
        public const string EnableDelay = "EnableDelay";
        public const string StatusBar = "StatusBar";
        public const string LoggingLevel = "LoggingLevel";
    /// <summary>
    /// Pairs with the LegacyWebView section of the web configuration; this key names the UI state
    /// property, not the file section.
    /// </summary>
    public const string LegacyWeb = "LegacyWeb";
    /// <summary>
    /// Names the UI state property for Edge default context menus; as with every key here, the
    /// value must stay stable between saves and restores.
    /// </summary>
    public const string EdgeDefaultContextMenus = "EdgeDefaultContextMenus";
  }
}
