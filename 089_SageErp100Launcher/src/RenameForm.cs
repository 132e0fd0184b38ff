/*
 * Shows a borderless one-line editor over a NavBar link's caption so the link can be renamed in
 * place. Rename records the link, places the form over the caption and selects the text. Enter
 * commits through RenameLink, Escape discards, and losing focus also commits; every one of these
 * paths hides the form. _renameLink carries the link from Rename to the commit, and clearing it
 * after a key makes any later commit do nothing.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraNavBar;
using DevExpress.XtraEditors;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
    public partial class RenameForm : XtraForm
    {
        /// <summary>
        /// Link being edited; null when no rename is pending.
        /// </summary>
        private NavBarItemLink _renameLink;

        /// <summary>
        /// Raised after a commit with the edited link, for the caller to persist or refresh.
        /// </summary>
        public EventHandler<NavBarItemLink> OnRename { get; set; }

        private void RenameLink()
        {
            // These early returns happen before the try, so OnRename is not raised for an empty or
            // unchanged name.
            if (_renameLink == null) { return; }
            if (string.IsNullOrEmpty(renameEdit.Text)) { return; }
            if (string.Equals(_renameLink.Item.Caption, renameEdit.Text)) { return; }

            // Alterar o caption no item para manter a compatibilidade da listagem assim que se der o refresh
            _renameLink.Item.Caption = renameEdit.Text;

            try
            {
                // Returning here still runs the finally block, so OnRename fires even when the
                // link has no element behind it.
                if (_renameLink.Item.Tag == null) { return; }

                var element = (ILauncherElement)_renameLink.Item.Tag;
                if (element == null) { return; }

                element.Description = renameEdit.Text;
            }
            finally
            {
                if (OnRename != null)
                {
                    OnRename(this, _renameLink);
                }
            }
        }

        private void RenameEditKeyDown(object sender, KeyEventArgs e)
        {
            // Other keys go on to the editor as normal typing.
            if (e.KeyCode != Keys.Return && e.KeyCode != Keys.Escape) { return; }
            e.Handled = true;

            try
            {
                if (e.KeyCode == Keys.Return)
                {
                    RenameLink();
                }

                // Cleared so the Deactivate that may follow hiding does not commit a second time.
                _renameLink = null;
            }
            finally
            {
                Visible = false;
            }
        }

        private void RenameFormLoad(object sender, EventArgs e)
        {
            // Two pixels taller than the editor, which sits at (1,1), leaving a one-pixel frame.
            Height = renameEdit.Height + 2;
        }

        private void RenameFormSizeChanged(object sender, EventArgs e)
        {
            // Keeps the one-pixel frame: a 222-wide form gives a 220-wide editor.
            renameEdit.SetBounds(1, 1, Width - 2, renameEdit.Height);
        }

        private void RenameFormDeactivate(object sender, EventArgs e)
        {
            try
            {
                RenameLink();
            }
            finally
            {
                Visible = false;
            }
        }

        public RenameForm()
        {
            InitializeComponent();
        }

        public void Rename(NavBarControl control, NavBarItemLink link)
        {
            if (control == null || link == null) { return; }

            _renameLink = link;

            // When the control shows its links in a NavPaneForm, both the link geometry and the
            // screen mapping come from that form.
            var linkInfo = control.NavPaneForm == null
                ? control.GetViewInfo().GetLinkInfo(link)
                : control.NavPaneForm.ViewInfo.GetLinkInfo(link);
            var captionRectangle = linkInfo.CaptionRectangle;

            var screenRect = control.NavPaneForm == null
                ? control.RectangleToScreen(captionRectangle)
                : control.NavPaneForm.RectangleToScreen(captionRectangle);

            renameEdit.Text = link.Caption;

            Update();
            // Example: a caption at screen (200, 50) puts the form at (196, 49); with a 250-wide
            // control and a caption left of 30, the width is 220.
            Left = screenRect.Left - 4;
            Top = screenRect.Top - 1;
            Width = control.Width - captionRectangle.Left;
            Height = renameEdit.Height + 2;

            Show();
            Focus();

            renameEdit.SelectAll();
        }
    }
}
