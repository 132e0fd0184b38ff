/*
 * Saves a form's window state and normal-state bounds under
 * HKEY_CURRENT_USER\Software\<applicationKey>, and restores them on a later run. The constructor
 * creates the key, so LoadState and SaveState can open it by path. Save takes values from the form
 * and writes them. Load reads them back and applies them only when a Valid flag is set and the
 * bounds are recorded and still on a screen.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

namespace PhotoView.Utility
{
    public class ApplicationState
    {
        private const string SoftwareKey = "Software";
        private const string StateName = "State";
        private const string ValidName = "Valid";
        private const string WidthName = "Width";
        private const string HeightName = "Height";
        private const string XName = "X";
        private const string YName = "Y";
		
        private FormWindowState _windowState;
        private Rectangle _restoreBounds;
        private string _subKey;
        private bool _valid;
        /// <summary>
        /// Any overlap with a screen's working area counts, so a window that is only partly on
        /// screen still passes.
        /// </summary>
        private bool IsVisibleOnAnyScreen(Rectangle rect)
        {
            foreach (Screen screen in Screen.AllScreens)
            {
                if (screen.WorkingArea.IntersectsWith(rect))
                {
                    return true;
                }
            }
            return false;
        }
        private bool LoadState()
        {
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(_subKey))
            {
                try
                {
                    // SetValue stores the bool as a string such as "True", so it is read back
                    // through ToString and TryParse. If the value is missing, it defaults to
                    // false.
                    if (!bool.TryParse((key.GetValue(ValidName, false) ?? false).ToString(), out _valid))
                    {
                        _valid = false;
                    }

                    if (!_valid)
                    {
                        return false;
                    }
                    // Ints written by SetValue are read back as boxed ints, so a direct cast
                    // works. A missing value gives -1, which matches the constructor's "not
                    // recorded" sentinel.
                    int x = (int)(key.GetValue(XName, -1) ?? -1);
                    int y = (int)(key.GetValue(YName, -1) ?? -1);
                    int width = (int)(key.GetValue(WidthName, -1) ?? -1);
                    int height = (int)(key.GetValue(HeightName, -1) ?? -1);
                    _restoreBounds = new Rectangle(x, y, width, height);
                    _windowState = (FormWindowState)(key.GetValue(StateName, 0) ?? 0);

                    return true;
                }
                finally
                {
                    key.Close();
                }
            }
        }
        private bool SaveState()
        {
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(_subKey, true))
            {
                try
                {
                    key.SetValue(XName, _restoreBounds.X);
                    key.SetValue(YName, _restoreBounds.Y);
                    key.SetValue(WidthName, _restoreBounds.Width);
                    key.SetValue(HeightName, _restoreBounds.Height);
                    key.SetValue(StateName, (int)_windowState);
                    key.SetValue(ValidName, true);
                    return true;
                }
                catch
                {
                    return false;
                }
                finally
                {
                    key.Close();
                }
            }
        }
        public ApplicationState(string applicationKey)
        {
            if (string.IsNullOrWhiteSpace(applicationKey))
            {
                throw new ArgumentNullException(nameof(applicationKey));
            }
            // Leading backslashes are trimmed so the path stays relative, e.g. "\PhotoView"
            // becomes "Software\PhotoView".
            _subKey = $@"{SoftwareKey}\{applicationKey.TrimStart(new char[] { '\\' })}";
            _restoreBounds = new Rectangle(-1, -1, -1, -1);
            _windowState = FormWindowState.Normal;
            _valid = false;
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(_subKey))
            {
                key.Close();
            }
        }
        public void Save(Form form)
        {
            if (form == null)
            {
                return;
            }

            // A minimized window is saved as Normal, so the next Load never starts minimized.
            _windowState = form.WindowState == FormWindowState.Minimized ? FormWindowState.Normal : form.WindowState;
            // In Normal state DesktopBounds is the live rectangle. When the form is maximized,
            // RestoreBounds holds the size it returns to.
            if (form.WindowState == FormWindowState.Normal)
            {
                _restoreBounds = form.DesktopBounds;
            }
            else
            {
                _restoreBounds = form.RestoreBounds;
            }
            SaveState();
        }
        public void Load(Form form)
        {
            if (form == null)
            {
                return;
            }
            if (!LoadState())
            {
                return;
            }
            // Switching to Normal first makes SetDesktopBounds set the normal-state rectangle
            // before any maximize is applied.
            form.WindowState = FormWindowState.Normal;
            // All four -1 values mean no bounds were ever recorded, so the form keeps its default
            // placement.
            if (_restoreBounds.Equals(new Rectangle(-1, -1, -1, -1)))
            {
                return;
            }
            // Off-screen bounds are skipped, for example after a monitor is removed, but the saved
            // WindowState is still applied below.
            if (IsVisibleOnAnyScreen(_restoreBounds))
            {
                form.SetDesktopBounds(_restoreBounds.Left, _restoreBounds.Top, _restoreBounds.Width, _restoreBounds.Height);
            }
            form.WindowState = WindowState;
        }
        public Rectangle RestoreBounds
        {
            get { return _restoreBounds; }
            set { _restoreBounds = value; }
        }
        public FormWindowState WindowState
        {
            get { return _windowState; }
            set { _windowState = value; }
        }
        /// <summary>
        /// Valid reflects only the flag read by the most recent LoadState. It stays false until
        /// Load succeeds.
        /// </summary>
        public bool Valid
        {
            get { return _valid; }
        }
    }
}
