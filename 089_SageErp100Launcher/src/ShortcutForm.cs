using System;
using System.IO;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Adds a Windows shortcut to a file or folder, or edits an existing one.
    /// </summary>
    public class ShortcutForm : XtraForm
    {
        private readonly TextEdit _title;
        private readonly TextEdit _location;

        public ShortcutForm() : this(null)
        {
        }

        public ShortcutForm(ILauncherElement element)
        {
            Text = element == null ? "Add Shortcut" : "Edit Shortcut";
            _title = DialogLayout.AddRow(this, "Name:", 0);
            _location = DialogLayout.AddRow(this, "Location:", 1);
            var browse = new SimpleButton { Text = "...", Location = new System.Drawing.Point(100, 72), Width = 30 };
            browse.Click += OnBrowse;
            Controls.Add(browse);
            DialogLayout.AddButtons(this, 2);
            if (element != null)
            {
                _title.Text = element.Description;
                using (var pidl = new PidlObject(element.TaskCommand))
                {
                    _location.Text = pidl.Location;
                }
            }
            StartPosition = FormStartPosition.CenterParent;
        }

        private void OnBrowse(object sender, EventArgs e)
        {
            using (var dialog = new OpenFileDialog { CheckFileExists = true, FileName = _location.Text })
            {
                if (dialog.ShowDialog(this) != DialogResult.OK) return;
                _location.Text = dialog.FileName;
                if (string.IsNullOrWhiteSpace(_title.Text))
                    _title.Text = Path.GetFileNameWithoutExtension(dialog.FileName);
            }
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            if (DialogResult != DialogResult.OK) return;
            var location = _location.Text.Trim();
            if (string.IsNullOrWhiteSpace(_title.Text) || !(File.Exists(location) || Directory.Exists(location)))
            {
                XtraMessageBox.Show(this, "Enter a name and an existing file or folder.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
                return;
            }
            var pidl = PidlObject.GetPidl(location);
            if (pidl == null)
            {
                XtraMessageBox.Show(this, "The location cannot be linked.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
                return;
            }
            Element = new PidlObject(pidl);
        }

        public string Title => _title.Text.Trim();

        /// <summary>
        /// The chosen item; the caller disposes it.
        /// </summary>
        public PidlObject Element { get; private set; }
    }
}
