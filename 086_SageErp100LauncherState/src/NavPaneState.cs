using System.Diagnostics.CodeAnalysis;
using Newtonsoft.Json;

namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Represents the <see cref="T:DevExpress.XtraNavBar.NavBarControl" /> UI state
    /// </summary>
    public class NavPaneState
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="NavPaneState" /> class
        /// </summary>
        public NavPaneState()
        {
            // Starts expanded on the first group; these values stand until a saved layout replaces
            // the whole object on load.
            Expanded = true;
            ActiveGroup = 0;
            // The -1 values appear to mean no secondary group and no limit on visible groups, as
            // no other value here marks them unset.
            ActiveGroup2 = -1;
            MaxVisibleGroups = -1;
            // Same starting width as the launcher's own navigation width default.
            ExpandedWidth = 230;
        }

        #region Properties

        /// <summary>
        /// Gets or sets the value indicating whether the navigation pane is expanded
        /// </summary>
        public bool Expanded { get; set; }

        /// <summary>
        /// Gets or sets the expanded width
        /// </summary>
        public int ExpandedWidth { get; set; }

        /// <summary>
        /// Gets or sets the active group index for the expanded navigation pane
        /// </summary>
        public int ActiveGroup { get; set; }

        /// <summary>
        /// Gets or sets the secondary active group index for the expanded navigation pane
        /// </summary>
        public int ActiveGroup2 { get; set; }

        /// <summary>
        /// Gets or sets the number of visible groups in the navigation pane
        /// </summary>
        public int MaxVisibleGroups { get; set; }

        #endregion Properties
    }
}
