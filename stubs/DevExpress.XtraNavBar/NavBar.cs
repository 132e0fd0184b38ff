// Stand-in for DevExpress.XtraNavBar (DevExpress WinForms): NavBarControl shows its groups and
// their item links as a tree (a group a top-level node, its links below it). A click on a link
// raises LinkClicked on the item, the group and the control; expanding and collapsing a group
// raise GroupExpanded/GroupCollapsed, and the clicked group becomes the active group.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraNavBar.Forms;
using DevExpress.XtraNavBar.ViewInfo;

namespace DevExpress.XtraNavBar
{
    public enum NavBarViewKind { Default, ExplorerBar, SideBar, NavigationPane, SkinExplorerBarView, SkinNavigationPane }

    public enum NavPaneState { Expanded, Collapsed }

    public enum LinkSelectionModeType { None, OneInGroup, OneInControl, OneInGroupAndAllowAutoSelect }

    [Flags]
    public enum NavBarDragDrop { None = 0, AllowDrag = 1, AllowDrop = 2, AllowOuterDrop = 4, Default = 8 }

    public class NavBarLinkEventArgs : EventArgs
    {
        public NavBarLinkEventArgs(NavBarItemLink link) { Link = link; }
        public NavBarItemLink Link { get; }
    }

    public delegate void NavBarLinkEventHandler(object sender, NavBarLinkEventArgs e);

    public class NavBarGroupEventArgs : EventArgs
    {
        public NavBarGroupEventArgs(NavBarGroup group) { Group = group; }
        public NavBarGroup Group { get; }
    }

    public delegate void NavBarGroupEventHandler(object sender, NavBarGroupEventArgs e);

    public class NavPaneMinimizedGroupFormShowingEventArgs : EventArgs
    {
        public NavPaneMinimizedGroupFormShowingEventArgs(NavPaneForm form) { NavPaneForm = form; }
        public NavPaneForm NavPaneForm { get; }
        public bool Cancel { get; set; }
    }

    public class NavPaneOptionsCanEditGroupFontEventArgs : EventArgs
    {
        public bool Result { get; set; } = true;
    }

    public class NavPaneOptionsResetEventArgs : EventArgs
    {
    }

    /// <summary>An entry of the bar; links place it in groups.</summary>
    public class NavBarItem : Component
    {
        private string _caption;
        private bool _enabled = true;
        private bool _visible = true;

        public NavBarItem() { }

        public NavBarItem(string caption) { _caption = caption; }

        public virtual string Caption { get => _caption; set { _caption = value; OnChanged(); } }
        public virtual bool Enabled { get => _enabled; set { _enabled = value; OnChanged(); } }
        public bool Visible { get => _visible; set { _visible = value; OnChanged(); } }
        public virtual bool CanDrag { get; set; } = true;
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Hint { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public int SmallImageIndex { get; set; } = -1;
        public int LargeImageIndex { get; set; } = -1;
        public NavBarImageOptions ImageOptions { get; } = new NavBarImageOptions();
        public AppearanceObject Appearance { get; } = new AppearanceObject();

        public IList<NavBarItemLink> Links => _links.AsReadOnly();
        internal readonly List<NavBarItemLink> _links = new List<NavBarItemLink>();

        public event NavBarLinkEventHandler LinkClicked;
        public event NavBarLinkEventHandler LinkPressed;

        public virtual bool IsSeparator() => false;

        internal void RaiseLinkClicked(NavBarItemLink link)
        {
            LinkPressed?.Invoke(this, new NavBarLinkEventArgs(link));
            LinkClicked?.Invoke(this, new NavBarLinkEventArgs(link));
        }

        private void OnChanged()
        {
            foreach (var link in _links) link.Group?.NavBar?.RefreshView();
        }
    }

    public class NavBarImageOptions
    {
        public Image SmallImage { get; set; }
        public Image LargeImage { get; set; }
        public int SmallImageIndex { get; set; } = -1;
        public int LargeImageIndex { get; set; } = -1;
        public DefaultBoolean AllowGlyphSkinning { get; set; }
    }

    /// <summary>A separator line between links.</summary>
    public class NavBarSeparatorItem : NavBarItem
    {
        public override bool IsSeparator() => true;
    }

    public class NavBarItemLink
    {
        internal NavBarItemLink(NavBarItem item) { Item = item; }

        public NavBarItem Item { get; }
        public NavBarGroup Group { get; internal set; }
        public string Caption => Item?.Caption;
        public bool Visible => Item != null && Item.Visible;
        public NavBarControl NavBar => Group?.NavBar;
    }

    public class NavLinkCollection : IEnumerable<NavBarItemLink>
    {
        private readonly NavBarGroup _group;
        private readonly List<NavBarItemLink> _links = new List<NavBarItemLink>();

        internal NavLinkCollection(NavBarGroup group) { _group = group; }

        public int Count => _links.Count;
        public NavBarItemLink this[int index] => _links[index];

        public NavBarItemLink Add(NavBarItem item) => Insert(_links.Count, item);

        public void AddRange(NavBarItemLink[] links)
        {
            foreach (var link in links) Add(link.Item);
        }

        public NavBarItemLink Insert(int index, NavBarItem item)
        {
            var link = new NavBarItemLink(item) { Group = _group };
            item._links.Add(link);
            _links.Insert(Math.Min(Math.Max(index, 0), _links.Count), link);
            _group.NavBar?.RefreshView();
            return link;
        }

        public void Remove(NavBarItemLink link)
        {
            if (!_links.Remove(link)) return;
            link.Item?._links.Remove(link);
            if (_group.SelectedLink == link) _group.SelectedLink = null;
            _group.NavBar?.RefreshView();
        }

        public void RemoveAt(int index) => Remove(_links[index]);

        public void Clear()
        {
            foreach (var link in _links) link.Item?._links.Remove(link);
            _links.Clear();
            _group.SelectedLink = null;
            _group.NavBar?.RefreshView();
        }

        public int IndexOf(NavBarItemLink link) => _links.IndexOf(link);

        /// <summary>Moves the link at one position to another.</summary>
        public void Move(int oldIndex, int newIndex)
        {
            if (oldIndex < 0 || oldIndex >= _links.Count) return;
            var link = _links[oldIndex];
            _links.RemoveAt(oldIndex);
            _links.Insert(Math.Min(Math.Max(newIndex, 0), _links.Count), link);
            _group.NavBar?.RefreshView();
        }

        public IEnumerator<NavBarItemLink> GetEnumerator() => _links.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class NavBarGroup : Component
    {
        private string _caption;
        private bool _expanded;
        private bool _visible = true;
        private NavBarItemLink _selectedLink;

        public NavBarGroup()
        {
            ItemLinks = new NavLinkCollection(this);
        }

        public NavBarGroup(string caption) : this() { _caption = caption; }

        public string Caption { get => _caption; set { _caption = value; NavBar?.RefreshView(); } }
        public string Name { get; set; }
        public object Tag { get; set; }
        public string Hint { get; set; }
        public SuperToolTip SuperTip { get; set; }
        public int SmallImageIndex { get; set; } = -1;
        public int LargeImageIndex { get; set; } = -1;
        public bool NavigationPaneVisible { get; set; } = true;
        public int TopVisibleLinkIndex { get; set; }
        public bool GroupStyleIsLargeIcons { get; set; }
        public NavBarImageOptions ImageOptions { get; } = new NavBarImageOptions();
        public NavBarDragDrop DragDropFlags { get; set; }
        public NavLinkCollection ItemLinks { get; }
        public NavBarControl NavBar { get; internal set; }

        public bool Visible { get => _visible; set { _visible = value; NavBar?.RefreshView(); } }

        public bool Expanded
        {
            get => _expanded;
            set
            {
                if (_expanded == value) return;
                _expanded = value;
                NavBar?.OnGroupExpandedChanged(this);
            }
        }

        public NavBarItemLink SelectedLink
        {
            get => _selectedLink;
            set { _selectedLink = value; NavBar?.RefreshView(); }
        }

        /// <summary>The links whose items are visible.</summary>
        public IList<NavBarItemLink> VisibleItemLinks => ItemLinks.Where(l => l.Visible).ToList();

        public event NavBarLinkEventHandler LinkClicked;

        internal void RaiseLinkClicked(NavBarItemLink link) => LinkClicked?.Invoke(this, new NavBarLinkEventArgs(link));
    }

    public class NavGroupCollection : IEnumerable<NavBarGroup>
    {
        private readonly NavBarControl _owner;
        private readonly List<NavBarGroup> _groups = new List<NavBarGroup>();

        internal NavGroupCollection(NavBarControl owner) { _owner = owner; }

        public int Count => _groups.Count;
        public NavBarGroup this[int index] => _groups[index];

        public NavBarGroup Add(NavBarGroup group)
        {
            group.NavBar = _owner;
            _groups.Add(group);
            _owner.RefreshView();
            return group;
        }

        public NavBarGroup Add() => Add(new NavBarGroup());

        public void AddRange(NavBarGroup[] groups)
        {
            foreach (var group in groups) Add(group);
        }

        public void Remove(NavBarGroup group)
        {
            if (_groups.Remove(group)) group.NavBar = null;
            if (_owner.ActiveGroup == group) _owner.ActiveGroup = null;
            _owner.RefreshView();
        }

        public void Clear()
        {
            foreach (var group in _groups) group.NavBar = null;
            _groups.Clear();
            _owner.ActiveGroup = null;
            _owner.RefreshView();
        }

        public int IndexOf(NavBarGroup group) => _groups.IndexOf(group);

        /// <summary>Moves the group at one position to another.</summary>
        public void Move(int oldIndex, int newIndex)
        {
            if (oldIndex < 0 || oldIndex >= _groups.Count) return;
            var group = _groups[oldIndex];
            _groups.RemoveAt(oldIndex);
            _groups.Insert(Math.Min(Math.Max(newIndex, 0), _groups.Count), group);
            _owner.RefreshView();
        }

        public int GetVisibleGroupCount() => _groups.Count(g => g.Visible && g.NavigationPaneVisible);

        public IEnumerator<NavBarGroup> GetEnumerator() => _groups.ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class OptionsNavPane
    {
        private readonly NavBarControl _owner;
        private NavPaneState _state;

        internal OptionsNavPane(NavBarControl owner) { _owner = owner; }

        public int ExpandedWidth { get; set; }
        public bool AllowOptionsMenuItem { get; set; }
        public bool ShowExpandButton { get; set; } = true;
        public bool ShowOverflowButton { get; set; } = true;
        public bool ShowOverflowPanel { get; set; } = true;

        public NavPaneState NavPaneState
        {
            get => _state;
            set
            {
                if (_state == value) return;
                _state = value;
                _owner.OnNavPaneStateChanged();
            }
        }
    }

    public class NavBarAppearances
    {
        public AppearanceObject Background { get; } = new AppearanceObject();
        public AppearanceObject Item { get; } = new AppearanceObject();
        public AppearanceObject GroupHeader { get; } = new AppearanceObject();
    }

    /// <summary>The group order and visibility the pane's options keep.</summary>
    public class NavBarGroupCustomizationInfo
    {
        public NavBarGroupCustomizationInfo(int position, bool visible)
        {
            Position = position;
            Visible = visible;
        }

        public int Position { get; }
        public bool Visible { get; }
    }

    public class NavBarCustomizationInfo : Dictionary<NavBarGroup, NavBarGroupCustomizationInfo>
    {
        public bool IsInitialized { get; set; }
    }

    public class NavBarControl : Control, ISupportInitialize
    {
        private readonly TreeView _tree = new TreeView
        {
            Dock = DockStyle.Fill,
            HideSelection = false,
            ShowLines = false,
            ShowRootLines = false,
            FullRowSelect = true,
            BorderStyle = System.Windows.Forms.BorderStyle.None,
            DrawMode = TreeViewDrawMode.OwnerDrawText,
            ItemHeight = 22,
        };
        private NavBarGroup _activeGroup;
        private int _updating;
        private bool _filling;

        public NavBarControl()
        {
            Groups = new NavGroupCollection(this);
            OptionsNavPane = new OptionsNavPane(this);
            Controls.Add(_tree);
            _tree.NodeMouseClick += OnNodeMouseClick;
            _tree.AfterExpand += (s, e) => { if (!_filling && e.Node.Tag is NavBarGroup g) g.Expanded = true; };
            _tree.AfterCollapse += (s, e) => { if (!_filling && e.Node.Tag is NavBarGroup g) g.Expanded = false; };
            _tree.DrawNode += OnDrawNode;
            _tree.ItemDrag += (s, e) =>
            {
                if ((DragDropFlags & NavBarDragDrop.AllowDrag) != 0 && ((TreeNode)e.Item).Tag is NavBarItemLink link && link.Item.CanDrag)
                    _tree.DoDragDrop(link, DragDropEffects.Copy | DragDropEffects.Move | DragDropEffects.Link);
            };
            _tree.DragEnter += (s, e) => OnDragEnter(e);
            _tree.DragLeave += (s, e) => OnDragLeave(e);
            _tree.DragOver += OnTreeDragOver;
            _tree.DragDrop += OnTreeDragDrop;
            _tree.MouseUp += (s, e) => OnMouseUp(e);
            _tree.MouseDown += (s, e) => OnMouseDown(e);
            _tree.MouseMove += (s, e) => OnMouseMove(e);
        }

        public NavGroupCollection Groups { get; }
        public OptionsNavPane OptionsNavPane { get; }
        public NavBarAppearances Appearance { get; } = new NavBarAppearances();
        public object SmallImages { get; set; }
        public object LargeImages { get; set; }
        public NavBarViewKind PaintStyleKind { get; set; }
        public BorderStyles BorderStyle { get; set; }
        public int NavigationPaneMaxVisibleGroups { get; set; } = -1;
        public int NavigationPaneGroupClientHeight { get; set; }
        public bool StoreDefaultPaintStyleName { get; set; }
        public LinkSelectionModeType LinkSelectionMode { get; set; }
        public ToolTipController ToolTipController { get; set; }
        public NavPaneForm NavPaneForm { get; internal set; }

        private NavBarDragDrop _dragDropFlags;

        public NavBarDragDrop DragDropFlags
        {
            get => _dragDropFlags;
            set
            {
                _dragDropFlags = value;
                _tree.AllowDrop = (value & (NavBarDragDrop.AllowDrop | NavBarDragDrop.AllowOuterDrop)) != 0;
            }
        }

        public override bool AllowDrop
        {
            get => base.AllowDrop;
            set { base.AllowDrop = value; _tree.AllowDrop = value; }
        }

        /// <summary>The order kept by the pane's options form.</summary>
        internal NavBarCustomizationInfo StateInfo { get; } = new NavBarCustomizationInfo();

        public NavBarGroup ActiveGroup
        {
            get => _activeGroup;
            set
            {
                if (_activeGroup == value) return;
                _activeGroup = value;
                RefreshView();
                ActiveGroupChanged?.Invoke(this, new NavBarGroupEventArgs(value));
            }
        }

        public event NavBarLinkEventHandler LinkClicked;
        public event NavBarGroupEventHandler ActiveGroupChanged;
        public event NavBarGroupEventHandler GroupExpanded;
        public event NavBarGroupEventHandler GroupCollapsed;
        public event EventHandler NavPaneStateChanged;
        public event NavBarDragDropEventHandler NavDragOver;
        public event NavBarDragDropEventHandler NavDragDrop;
        public event CustomDrawNavBarElementEventHandler CustomDrawLink;
        public event CustomDrawNavBarElementEventHandler CustomDrawGroupCaption;
        public event EventHandler<NavPaneMinimizedGroupFormShowingEventArgs> NavPaneMinimizedGroupFormShowing;
        public event EventHandler<NavPaneOptionsCanEditGroupFontEventArgs> NavPaneOptionsCanEditGroupFont;
        public event EventHandler<NavPaneOptionsResetEventArgs> NavPaneOptionsReset;

        public void BeginInit() { }
        public void EndInit() => RefreshView();

        public void BeginUpdate() => _updating++;

        public void EndUpdate()
        {
            _updating = Math.Max(0, _updating - 1);
            RefreshView();
        }

        /// <summary>Finds the group or link under a point of the control.</summary>
        public NavBarHitInfo CalcHitInfo(Point point)
        {
            var info = new NavBarHitInfo { HitPoint = point };
            var node = _tree.GetNodeAt(point);
            if (node?.Tag is NavBarItemLink link)
            {
                info.Link = link;
                info.Group = link.Group;
                info.HitTest = NavBarHitTest.Link;
            }
            else if (node?.Tag is NavBarGroup group)
            {
                info.Group = group;
                info.HitTest = NavBarHitTest.GroupCaption;
            }
            else if (ClientRectangle.Contains(point))
            {
                info.Group = ActiveGroup;
                info.HitTest = ActiveGroup != null ? NavBarHitTest.GroupClient : NavBarHitTest.None;
            }
            return info;
        }

        public NavBarViewInfo GetViewInfo() => new NavBarViewInfo(this);

        /// <summary>The bounds of a link's row, in the control's coordinates.</summary>
        internal Rectangle GetLinkBounds(NavBarItemLink link)
        {
            var node = FindNode(_tree.Nodes, link);
            return node == null ? Rectangle.Empty : new Rectangle(0, node.Bounds.Top, ClientSize.Width, node.Bounds.Height);
        }

        internal void RaiseNavPaneOptionsReset() => NavPaneOptionsReset?.Invoke(this, new NavPaneOptionsResetEventArgs());

        internal bool CanEditGroupFont()
        {
            var args = new NavPaneOptionsCanEditGroupFontEventArgs();
            NavPaneOptionsCanEditGroupFont?.Invoke(this, args);
            return args.Result;
        }

        internal void OnGroupExpandedChanged(NavBarGroup group)
        {
            RefreshView();
            if (group.Expanded) GroupExpanded?.Invoke(this, new NavBarGroupEventArgs(group));
            else GroupCollapsed?.Invoke(this, new NavBarGroupEventArgs(group));
        }

        internal void OnNavPaneStateChanged()
        {
            RefreshView();
            NavPaneStateChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>Fills the tree again from the groups and links, unless an update is under way.</summary>
        internal void RefreshView()
        {
            if (_updating > 0) return;
            _filling = true;
            _tree.BeginUpdate();
            try
            {
                _tree.Nodes.Clear();
                var collapsed = OptionsNavPane.NavPaneState == NavPaneState.Collapsed;
                var pane = PaintStyleKind == NavBarViewKind.NavigationPane;
                foreach (var group in Groups)
                {
                    if (!group.Visible || !group.NavigationPaneVisible) continue;
                    var groupNode = new TreeNode(group.Caption) { Tag = group, NodeFont = new Font(Font, FontStyle.Bold) };
                    _tree.Nodes.Add(groupNode);
                    var open = pane ? group == ActiveGroup && !collapsed : group.Expanded || Groups.Count == 1;
                    if (!open) continue;
                    foreach (var link in group.ItemLinks)
                    {
                        if (!link.Visible) continue;
                        var linkNode = new TreeNode(link.Item.IsSeparator() ? new string('\u2500', 12) : link.Caption)
                        {
                            Tag = link,
                            ToolTipText = link.Item.SuperTip?.ToString() ?? link.Item.Hint,
                        };
                        groupNode.Nodes.Add(linkNode);
                        if (group.SelectedLink == link) _tree.SelectedNode = linkNode;
                    }
                    groupNode.Expand();
                }
            }
            finally
            {
                _tree.EndUpdate();
                _filling = false;
            }
        }

        private static TreeNode FindNode(TreeNodeCollection nodes, object tag)
        {
            foreach (TreeNode node in nodes)
            {
                if (node.Tag == tag) return node;
                var found = FindNode(node.Nodes, tag);
                if (found != null) return found;
            }
            return null;
        }

        private void OnNodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            if (e.Button != MouseButtons.Left) return;
            if (e.Node.Tag is NavBarGroup group)
            {
                if (PaintStyleKind == NavBarViewKind.NavigationPane && OptionsNavPane.NavPaneState == NavPaneState.Collapsed) ShowNavPaneForm(group);
                else if (PaintStyleKind == NavBarViewKind.NavigationPane) ActiveGroup = group;
                else group.Expanded = !group.Expanded;
                return;
            }
            if (e.Node.Tag is NavBarItemLink link) ClickLink(link);
        }

        /// <summary>A click on a link: selects it where links are selected and raises LinkClicked.</summary>
        internal void ClickLink(NavBarItemLink link)
        {
            if (!link.Item.Enabled || link.Item.IsSeparator()) return;
            if (LinkSelectionMode != LinkSelectionModeType.None) link.Group.SelectedLink = link;
            link.Item.RaiseLinkClicked(link);
            link.Group.RaiseLinkClicked(link);
            LinkClicked?.Invoke(this, new NavBarLinkEventArgs(link));
        }

        /// <summary>Shows a collapsed pane's group in a pop-up form beside the control.</summary>
        private void ShowNavPaneForm(NavBarGroup group)
        {
            NavPaneForm?.Close();
            var form = new NavPaneForm(this, group);
            var args = new NavPaneMinimizedGroupFormShowingEventArgs(form);
            NavPaneForm = form;
            form.FormClosed += (s, e) => { if (NavPaneForm == form) NavPaneForm = null; };
            NavPaneMinimizedGroupFormShowing?.Invoke(this, args);
            if (args.Cancel || form.IsDisposed || NavPaneForm != form) return;
            form.Location = PointToScreen(new Point(Width, 0));
            form.Show(FindForm());
        }

        private void OnDrawNode(object sender, DrawTreeNodeEventArgs e)
        {
            var appearance = new AppearanceObject { Font = e.Node.NodeFont ?? _tree.Font, ForeColor = ForeColor };
            CustomDrawNavBarElementEventArgs args = null;
            if (e.Node.Tag is NavBarItemLink link && CustomDrawLink != null)
            {
                args = new CustomDrawNavBarElementEventArgs(e.Graphics, e.Bounds, new NavLinkInfoArgs(link), appearance);
                CustomDrawLink(this, args);
            }
            else if (e.Node.Tag is NavBarGroup group && CustomDrawGroupCaption != null)
            {
                args = new CustomDrawNavBarElementEventArgs(e.Graphics, e.Bounds, new NavGroupInfoArgs(group), appearance);
                CustomDrawGroupCaption(this, args);
            }
            if (args != null && args.Handled) return;
            var selected = (e.State & TreeNodeStates.Selected) != 0;
            if (selected) e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds);
            TextRenderer.DrawText(e.Graphics, e.Node.Text, appearance.Font, e.Bounds, selected ? SystemColors.HighlightText : appearance.ForeColor, TextFormatFlags.VerticalCenter | TextFormatFlags.Left);
        }

        private NavBarDragDropEventArgs DragArgs(DragEventArgs e)
        {
            var info = CalcHitInfo(PointToClient(new Point(e.X, e.Y)));
            return new NavBarDragDropEventArgs(e, info.Group, info.Link);
        }

        private void OnTreeDragOver(object sender, DragEventArgs e)
        {
            OnDragOver(e);
            var args = DragArgs(e);
            args.Effect = e.Effect;
            NavDragOver?.Invoke(this, args);
            e.Effect = args.Effect;
        }

        private void OnTreeDragDrop(object sender, DragEventArgs e)
        {
            var args = DragArgs(e);
            args.Effect = e.Effect;
            NavDragDrop?.Invoke(this, args);
            if (!args.Handled) OnDragDrop(e);
        }
    }
}

namespace DevExpress.XtraNavBar.ViewInfo
{
    public enum NavBarHitTest { None, Link, GroupCaption, GroupClient }

    public class NavBarHitInfo
    {
        public NavBarHitTest HitTest { get; internal set; }
        public Point HitPoint { get; internal set; }
        public NavBarGroup Group { get; internal set; }
        public NavBarItemLink Link { get; internal set; }

        public bool InLink => HitTest == NavBarHitTest.Link;
        public bool InGroup => Group != null;
        public bool InGroupCaption => HitTest == NavBarHitTest.GroupCaption;
    }

    public class NavBarDragDropEventArgs : DragEventArgs
    {
        internal NavBarDragDropEventArgs(DragEventArgs e, NavBarGroup group, NavBarItemLink link)
            : base(e.Data, e.KeyState, e.X, e.Y, e.AllowedEffect, e.Effect)
        {
            Group = group;
            Link = link;
        }

        public NavBarGroup Group { get; }
        public NavBarItemLink Link { get; }
        public int InsertPosition => Link == null ? -1 : Link.Group.ItemLinks.IndexOf(Link);
        public bool Handled { get; set; }
    }

    public delegate void NavBarDragDropEventHandler(object sender, NavBarDragDropEventArgs e);

    public class ObjectInfoArgs
    {
    }

    public class NavLinkInfoArgs : ObjectInfoArgs
    {
        internal NavLinkInfoArgs(NavBarItemLink link) { Link = link; }
        public NavBarItemLink Link { get; }
        public Rectangle Bounds { get; internal set; }
        public Rectangle CaptionRectangle => Bounds;
    }

    public class NavGroupInfoArgs : ObjectInfoArgs
    {
        internal NavGroupInfoArgs(NavBarGroup group) { Group = group; }
        public NavBarGroup Group { get; }
    }

    public class CustomDrawNavBarElementEventArgs : EventArgs
    {
        internal CustomDrawNavBarElementEventArgs(Graphics graphics, Rectangle bounds, ObjectInfoArgs info, AppearanceObject appearance)
        {
            Graphics = graphics;
            RealBounds = bounds;
            ObjectInfo = info;
            Appearance = appearance;
        }

        public Graphics Graphics { get; }
        public Rectangle RealBounds { get; }
        public ObjectInfoArgs ObjectInfo { get; }
        public AppearanceObject Appearance { get; }
        public bool Handled { get; set; }
    }

    public delegate void CustomDrawNavBarElementEventHandler(object sender, CustomDrawNavBarElementEventArgs e);

    public class NavBarViewInfo
    {
        private readonly NavBarControl _owner;

        internal NavBarViewInfo(NavBarControl owner) { _owner = owner; }

        public NavLinkInfoArgs GetLinkInfo(NavBarItemLink link) => new NavLinkInfoArgs(link) { Bounds = _owner.GetLinkBounds(link) };
    }
}
