// Stand-in for DevExpress.XtraNavBar's forms (DevExpress WinForms): the pop-up form of a collapsed
// navigation pane, and the navigation pane options dialog (group order and visibility).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.XtraNavBar.ViewInfo;

namespace DevExpress.XtraNavBar.Forms
{
    /// <summary>Lists one group's links; a click on a link acts as on the bar itself.</summary>
    public class NavPaneForm : Form
    {
        private readonly ListBox _list = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };

        internal NavPaneForm(NavBarControl navBar, NavBarGroup group)
        {
            NavBar = navBar;
            Group = group;
            FormBorderStyle = FormBorderStyle.SizableToolWindow;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            Text = group.Caption;
            Size = new Size(Math.Max(navBar.OptionsNavPane.ExpandedWidth, 200), Math.Max(navBar.Height, 200));
            _list.DisplayMember = nameof(NavBarItemLink.Caption);
            _list.Items.AddRange(group.VisibleItemLinks.Cast<object>().ToArray());
            _list.MouseClick += (s, e) =>
            {
                if (e.Button == MouseButtons.Left && LinkAt(e.Location) is NavBarItemLink link) NavBar.ClickLink(link);
            };
            _list.MouseUp += (s, e) => OnMouseUp(e);
            Controls.Add(_list);
            ViewInfo = new NavPaneFormViewInfo(this);
        }

        public NavBarControl NavBar { get; }
        public NavBarGroup Group { get; }
        public NavPaneFormViewInfo ViewInfo { get; }

        internal NavBarItemLink LinkAt(Point point)
        {
            var index = _list.IndexFromPoint(point);
            return index >= 0 ? _list.Items[index] as NavBarItemLink : null;
        }

        internal Rectangle LinkBounds(NavBarItemLink link)
        {
            var index = _list.Items.IndexOf(link);
            return index < 0 ? Rectangle.Empty : _list.GetItemRectangle(index);
        }
    }

    public class NavPaneFormViewInfo
    {
        private readonly NavPaneForm _form;

        internal NavPaneFormViewInfo(NavPaneForm form) { _form = form; }

        public NavLinkInfoArgs GetLinkInfo(NavBarItemLink link) => new NavLinkInfoArgs(link) { Bounds = _form.LinkBounds(link) };
    }

}

namespace DevExpress.XtraNavBar
{
    /// <summary>The group order and visibility picked in the options dialog, applied to a bar.</summary>
    public class PaneCustomizationHelper
    {
        public void Customize(NavBarControl navBar, NavBarCustomizationInfo info)
        {
            navBar.BeginUpdate();
            try
            {
                foreach (var entry in info.OrderBy(e => e.Value.Position))
                {
                    navBar.Groups.Move(navBar.Groups.IndexOf(entry.Key), entry.Value.Position);
                    entry.Key.NavigationPaneVisible = entry.Value.Visible;
                }
            }
            finally
            {
                navBar.EndUpdate();
            }
        }
    }

    /// <summary>Lists the bar's groups with a check box each, to order and show or hide them.</summary>
    public class NavPaneOptionsForm : Form
    {
        private readonly NavBarControl _navBar;
        private readonly CheckedListBox _groups = new CheckedListBox { Location = new Point(12, 12), Size = new Size(220, 160), CheckOnClick = true };

        public NavPaneOptionsForm(NavBarControl navBar, PaneCustomizationHelper helper)
        {
            _navBar = navBar;
            Text = "Navigation Pane Options";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            ClientSize = new Size(330, 220);
            _groups.DisplayMember = nameof(NavBarGroup.Caption);
            Fill(navBar.Groups.Select(g => Tuple.Create(g, g.NavigationPaneVisible)));

            var up = new Button { Text = "Move Up", Location = new Point(240, 12), Width = 80 };
            var down = new Button { Text = "Move Down", Location = new Point(240, 42), Width = 80 };
            var reset = new Button { Text = "Reset", Location = new Point(240, 72), Width = 80 };
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(156, 185), Width = 80 };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(240, 185), Width = 80 };
            up.Click += (s, e) => MoveSelected(-1);
            down.Click += (s, e) => MoveSelected(1);
            reset.Click += (s, e) =>
            {
                navBar.RaiseNavPaneOptionsReset();
                Fill(navBar.Groups.Select(g => Tuple.Create(g, g.NavigationPaneVisible)));
            };
            ok.Click += (s, e) =>
            {
                CustomizationInfo.Clear();
                for (var i = 0; i < _groups.Items.Count; i++)
                    CustomizationInfo[(NavBarGroup)_groups.Items[i]] = new NavBarGroupCustomizationInfo(i, _groups.GetItemChecked(i));
                CustomizationInfo.IsInitialized = true;
            };
            Controls.AddRange(new Control[] { _groups, up, down, reset, ok, cancel });
            AcceptButton = ok;
            CancelButton = cancel;
        }

        public NavBarCustomizationInfo CustomizationInfo { get; } = new NavBarCustomizationInfo();

        private void Fill(IEnumerable<Tuple<NavBarGroup, bool>> groups)
        {
            _groups.Items.Clear();
            foreach (var group in groups) _groups.Items.Add(group.Item1, group.Item2);
        }

        private void MoveSelected(int step)
        {
            var index = _groups.SelectedIndex;
            var target = index + step;
            if (index < 0 || target < 0 || target >= _groups.Items.Count) return;
            var item = _groups.Items[index];
            var isChecked = _groups.GetItemChecked(index);
            _groups.Items.RemoveAt(index);
            _groups.Items.Insert(target, item);
            _groups.SetItemChecked(target, isChecked);
            _groups.SelectedIndex = target;
        }
    }
}

namespace DevExpress.XtraNavBar.ViewInfo
{
    public class NavPaneFormHitInfo
    {
        private readonly Forms.NavPaneForm _form;

        public NavPaneFormHitInfo(Forms.NavPaneForm form) { _form = form; }

        public NavBarItemLink Link { get; private set; }

        public void CalcHitInfo(Point point) => Link = _form.LinkAt(point);
    }
}
