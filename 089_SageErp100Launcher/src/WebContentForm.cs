using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraEditors;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Lists the user's web content links to add, edit, remove and reorder them.
    /// </summary>
    public class WebContentForm : XtraForm
    {
        private readonly ListBoxControl _list = new ListBoxControl { Location = new System.Drawing.Point(12, 12), Size = new System.Drawing.Size(300, 200) };

        public WebContentForm(IEnumerable<ILauncherElement> elements)
        {
            Text = "Web Content";
            Controls.Add(_list);
            foreach (var element in elements) _list.Items.Add(element);
            var top = 12;
            foreach (var action in new (string Text, EventHandler Click)[] { ("Add...", OnAdd), ("Edit...", OnEdit), ("Remove", OnRemove), ("Up", (s, e) => Move(-1)), ("Down", (s, e) => Move(1)) })
            {
                var button = new SimpleButton { Text = action.Text, Location = new System.Drawing.Point(325, top) };
                button.Click += action.Click;
                Controls.Add(button);
                top += 30;
            }
            DialogLayout.AddButtons(this, 7);
            StartPosition = FormStartPosition.CenterParent;
        }

        private void OnAdd(object sender, EventArgs e)
        {
            using (var dialog = new LinkForm(null))
            {
                if (dialog.ShowDialog(this) == DialogResult.OK && dialog.Element != null)
                    _list.SelectedIndex = _list.Items.Add(dialog.Element);
            }
        }

        private void OnEdit(object sender, EventArgs e)
        {
            if (!(_list.SelectedItem is ILauncherElement element)) return;
            using (var dialog = new LinkForm(element))
            {
                if (dialog.ShowDialog(this) == DialogResult.OK && dialog.Modified)
                    _list.Items[_list.SelectedIndex] = element;
            }
        }

        private void OnRemove(object sender, EventArgs e)
        {
            if (_list.SelectedIndex >= 0) _list.Items.RemoveAt(_list.SelectedIndex);
        }

        private void Move(int step)
        {
            var index = _list.SelectedIndex;
            if (index < 0 || index + step < 0 || index + step >= _list.Items.Count) return;
            var item = _list.Items[index];
            _list.Items.RemoveAt(index);
            _list.Items.Insert(index + step, item);
            _list.SelectedIndex = index + step;
        }

        public IEnumerable<ILauncherElement> Elements => _list.Items.Cast<ILauncherElement>().ToList();
    }
}
