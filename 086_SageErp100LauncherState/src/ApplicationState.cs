using System;
using System.Drawing;
using System.Windows.Forms;

namespace Sage.Erp100.Launcher.State
{
    /// <summary>
    /// Represents an application form UI state
    /// </summary>
    public class ApplicationState
    {
        #region Fields

        /// <summary>
        /// Bounds of -1 in every field mark a state that has never been saved.
        /// </summary>
        private Rectangle _restoreBounds;
        private FormWindowState _windowState;

        #endregion Fields

        #region Methods

        /// <summary>
        ///     Determines if a Rectangle is at least partly visible on any one of the screens
        /// </summary>
        /// <param name="rect">The s rectangle.</param>
        /// <returns>Boolean if the rectangle is visible on one or more monitors this returns True.</returns>
        private bool IsVisibleOnAnyScreen(Rectangle rect)
        {
            // Only the working area counts, so a window lying only over a taskbar counts as off
            // screen.
            foreach (var screen in Screen.AllScreens)
            {
                if (screen.WorkingArea.IntersectsWith(rect))
                {
                    return true;
                }
            }
            return false;
        }

        #endregion Methods

        /// <summary>
        /// Initializes a new instance of the <see cref="ApplicationState" /> class
        /// </summary>
        public ApplicationState()
        {
            // The sentinel that Load checks to skip restoring bounds.
            _restoreBounds = new Rectangle(-1, -1, -1, -1);
            _windowState = FormWindowState.Normal;
        }

        #region Methods

        /// <summary>
        /// Saves the form state
        /// </summary>
        public void Save(Form form)
        {
            if (form == null)
            {
                return;
            }
            // When minimized or maximized the restore bounds are kept, so the normal size comes
            // back later.
            _windowState = form.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : form.WindowState;
            _restoreBounds = form.WindowState == FormWindowState.Normal ? form.DesktopBounds : form.RestoreBounds;
        }

        /// <summary>
        /// Loads the saved form state
        /// </summary>
        /// <param name="form">The form</param>
        public void Load(Form form)
        {
            if (form == null)
            {
                return;
            }

            // The form is made normal first so that the bounds set next apply to the normal window
            // rather than being lost to a maximized one.
            form.WindowState = FormWindowState.Normal;
            if (_restoreBounds.Equals(new Rectangle(-1, -1, -1, -1)))
            {
                return;
            }

            // Bounds wholly off every screen, as after a monitor is removed, are ignored and the
            // form keeps its default place.
            if (IsVisibleOnAnyScreen(_restoreBounds))
            {
                form.SetDesktopBounds(_restoreBounds.Left, _restoreBounds.Top, _restoreBounds.Width, _restoreBounds.Height);
            }

            // The saved state is applied last, so a maximized form still remembers its normal
            // bounds.
            form.WindowState = WindowState;
        }

        #endregion Methods

        #region Properties

        /// <summary>
        /// Gets or sets the bounds prior to minimizing or maximizing
        /// </summary>
        public Rectangle RestoreBounds
        {
            get { return _restoreBounds; }
            set { _restoreBounds = value; }
        }

        /// <summary>
        /// Gets or sets the form window state
        /// </summary>
        public FormWindowState WindowState
        {
            get { return _windowState; }
            set { _windowState = value; }
        }

        #endregion Properties
    }
}
