using System;
using System.Diagnostics.CodeAnalysis;
using Newtonsoft.Json;

namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Represents the <see cref="T:DevExpress.XtraNavBar.NavBarGroup" /> UI state
    /// </summary>
    public class GroupState
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="GroupState" /> class
        /// </summary>
        public GroupState(int index)
        {
            // Each group starts shown in both the collapsed and expanded pane; the caller passes
            // the group's position.
            Index = index;
            NavigationPaneVisible = true;
            Visible = true;
        }

        #region Properties

        /// <summary>
        /// Gets or sets the group index
        /// </summary>
        public int Index { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the group is visible in the collapsed navigation pane
        /// </summary>
        public bool NavigationPaneVisible { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the group is visible in the expanded navigation pane
        /// </summary>
        public bool Visible { get; set; }

        #endregion Properties
    }
}
