using System;

namespace Sage.Erp100.Launcher.Command
{
    /// <summary>
    /// Module changed event data
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1501:AvoidExcessiveInheritance")]
    public class ModuleEventArgs : EventArgs
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="ModuleEventArgs"/> class.
        /// </summary>
        /// <param name="moduleId">The module id.</param>
        public ModuleEventArgs(string moduleId)
        {
            // Both null and empty module ids are rejected with ArgumentNullException, so ModuleId
            // is never empty after construction.
            if (String.IsNullOrEmpty(moduleId))
                throw new ArgumentNullException("moduleId");
            ModuleId = moduleId;
        }

        /// <summary>
        /// Gets or sets the module id.
        /// </summary>
        /// <value>
        /// The module id.
        /// </value>
        public string ModuleId { get; set; }
    }
}
