using System;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Adds a web shortcut, or edits the name and address of an existing one.
    /// </summary>
    public class LinkForm : XtraForm
    {
        private readonly TextEdit _name;
        private readonly TextEdit _address;

        public LinkForm(ILauncherElement element)
        {
            Text = element == null ? "Add Link" : "Edit Link";
            Element = element;
            _name = DialogLayout.AddRow(this, "Name:", 0);
            _address = DialogLayout.AddRow(this, "Address:", 1);
            DialogLayout.AddButtons(this, 2);
            _name.Text = element?.Description;
            _address.Text = element?.TaskCommand;
            StartPosition = FormStartPosition.CenterParent;
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            base.OnFormClosing(e);
            if (DialogResult != DialogResult.OK) return;
            // Both fields are needed; the dialog stays open until they are filled.
            if (string.IsNullOrWhiteSpace(_name.Text) || string.IsNullOrWhiteSpace(_address.Text))
            {
                XtraMessageBox.Show(this, "Enter a name and an address.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                e.Cancel = true;
                return;
            }
            var name = _name.Text.Trim();
            var address = _address.Text.Trim();
            if (Element == null)
            {
                Element = new LinkElement
                {
                    ElementType = ElementType.WebShortcut,
                    ImageId = "html",
                    Description = name,
                    TaskCommand = address,
                    Id = BaseElement.StringToGuid(address).ToString("N"),
                    IsUserDefined = true
                };
                Modified = true;
                return;
            }
            Modified = !string.Equals(Element.Description, name) || !string.Equals(Element.TaskCommand, address);
            Element.Description = name;
            Element.TaskCommand = address;
        }

        public ILauncherElement Element { get; private set; }

        public bool Modified { get; private set; }
    }
}
