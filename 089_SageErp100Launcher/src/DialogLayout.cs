using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Shared layout of the small edit dialogs: labelled rows and OK/Cancel buttons.
    /// </summary>
    internal static class DialogLayout
    {
        public static TextEdit AddRow(Form form, string caption, int row)
        {
            form.Controls.Add(new LabelControl { Text = caption, Location = new Point(12, 15 + row * 30), AutoSize = true });
            var edit = new TextEdit { Location = new Point(100, 12 + row * 30), Width = 300 };
            form.Controls.Add(edit);
            return edit;
        }

        public static void AddButtons(Form form, int row)
        {
            var ok = new SimpleButton { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(244, 12 + row * 30) };
            var cancel = new SimpleButton { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(325, 12 + row * 30) };
            form.Controls.Add(ok);
            form.Controls.Add(cancel);
            form.AcceptButton = ok;
            form.CancelButton = cancel;
            form.FormBorderStyle = FormBorderStyle.FixedDialog;
            form.MinimizeBox = form.MaximizeBox = false;
            form.ShowInTaskbar = false;
            form.ClientSize = new Size(412, 48 + row * 30);
        }
    }
}
