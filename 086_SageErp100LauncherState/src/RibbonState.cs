namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Represents the <see cref="T:DevExpress.XtraBars.Ribbon.RibbonControl" /> UI state
    /// </summary>
    public class RibbonState
    {
        #region Fields

        /// <summary>
        /// The backing field adds no check; the index is not clamped against the pages that exist.
        /// </summary>
        private int _pageIndex;

        #endregion Fields

        /// <summary>
        /// Initializes a new instance of the <see cref="RibbonState" /> class
        /// </summary>
        public RibbonState()
        {
            // Starts with the toolbar inside the ribbon on the first page; Minimized starts false.
            DefaultToolbarLocation = true;
            PageIndex = 0;
        }

        #region Properties

        /// <summary>
        /// Gets or sets a value indicating whether the toolbar is part of the ribbon (default) or drawn under Quick Access
        /// </summary>
        public bool DefaultToolbarLocation { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether the ribbon is minimized
        /// </summary>
        public bool Minimized { get; set; }

        /// <summary>
        /// Gets or sets the selected ribbon page index
        /// </summary>
        public int PageIndex
        {
            get { return _pageIndex; }
            set { _pageIndex = value; }
        }

        #endregion Properties
    }
}
