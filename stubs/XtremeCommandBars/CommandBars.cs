// Stands in for Codejock's CommandBars ActiveX control and its interop types (XtremeCommandBars.dll): the
// command bars keep their bars, ribbon tabs, groups and controls, find controls by id, and raise Execute to
// the advised event sinks when a control is clicked or a key binding is pressed. The ribbon is drawn with
// tool strips: a row of tab buttons and the groups of the chosen tab; the system button opens the popup or
// the backstage view attached to it.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;

namespace XtremeCommandBars
{
    /// <summary>Events the command bars raise to their sinks.</summary>
    [Guid("b7c1c6a8-5d0e-4f43-9a57-0c5b8e1f2d31")]
    public interface _DCommandBarsEvents
    {
        void Execute(CommandBarControl control);
        void ControlSelected(CommandBarControl control);
    }

    public interface ICommandBarControl
    {
        int Id { get; }
    }

    public class CommandBarControl : ICommandBarControl
    {
        internal readonly CommandBars Owner;
        internal readonly ToolStripItem Item;
        private int iconId;

        internal CommandBarControl(CommandBars owner, XTPControlType type, int id, ToolStripItem item)
        {
            Owner = owner;
            Type = type;
            Id = id;
            Item = item;
            IconId = id;
            item.Click += (s, e) => OnClick();
            item.MouseEnter += (s, e) => owner.RaiseControlSelected(this);
        }

        public XTPControlType Type { get; }

        public int Id { get; }

        public string Caption { get => Item.Text; set => Item.Text = value; }

        public string TooltipText { get => Item.ToolTipText; set => Item.ToolTipText = value; }

        public bool Enabled { get => Item.Enabled; set => Item.Enabled = value; }

        public bool Visible { get => Item.Available; set => Item.Available = value; }

        /// <summary>Id of the icon shown, looked up in the command bars' icons; it starts as the control's id.</summary>
        public int IconId
        {
            get => iconId;
            set { iconId = value; Item.Image = Owner.Icons?.GetImage(value); }
        }

        public XTPButtonStyle Style
        {
            get => Item.DisplayStyle == ToolStripItemDisplayStyle.Text ? XTPButtonStyle.xtpButtonCaption : XTPButtonStyle.xtpButtonAutomatic;
            set => Item.DisplayStyle = value == XTPButtonStyle.xtpButtonCaption ? ToolStripItemDisplayStyle.Text : ToolStripItemDisplayStyle.ImageAndText;
        }

        /// <summary>The ribbon group that holds the control, or Nothing.</summary>
        public RibbonGroup RibbonGroup { get; internal set; }

        internal virtual void OnClick() => Owner.RaiseExecute(this);

        internal virtual IEnumerable<CommandBarControl> WithDescendants() { yield return this; }
    }

    public class CommandBarPopup : CommandBarControl
    {
        private CommandBar commandBar;

        internal CommandBarPopup(CommandBars owner, int id, ToolStripDropDownItem item) : base(owner, XTPControlType.xtpControlPopup, id, item)
        {
            commandBar = new CommandBar(owner, item.DropDownItems, true);
        }

        /// <summary>The bar the popup opens; a backstage view set here replaces the drop-down list.</summary>
        public CommandBar CommandBar
        {
            get => commandBar;
            set
            {
                ((ToolStripDropDownItem)Item).DropDownItems.Clear();
                commandBar = value;
            }
        }

        internal override void OnClick()
        {
            if (commandBar is RibbonBackstageView view) Owner.ShowBackstage(view);
        }

        internal override IEnumerable<CommandBarControl> WithDescendants() => base.WithDescendants().Concat(commandBar.Descendants());
    }

    public class CommandBarControls : IEnumerable<CommandBarControl>
    {
        private readonly CommandBars owner;
        private readonly ToolStripItemCollection items;
        private readonly bool menu;
        private readonly List<CommandBarControl> controls = new List<CommandBarControl>();

        internal CommandBarControls(CommandBars owner, ToolStripItemCollection items, bool menu)
        {
            this.owner = owner;
            this.items = items;
            this.menu = menu;
        }

        /// <summary>Adds a button or popup; before is the 1-based position it goes in front of.</summary>
        public CommandBarControl Add(XTPControlType type, int id, string caption, object before = null, object temporary = null)
        {
            ToolStripItem item;
            CommandBarControl control;
            if (type == XTPControlType.xtpControlPopup)
            {
                ToolStripDropDownItem dropDown = menu ? new ToolStripMenuItem(caption) : (ToolStripDropDownItem)new ToolStripDropDownButton(caption);
                item = dropDown;
                control = new CommandBarPopup(owner, id, dropDown);
            }
            else
            {
                item = menu ? new ToolStripMenuItem(caption) : (ToolStripItem)new ToolStripButton(caption);
                control = new CommandBarControl(owner, type, id, item);
            }
            if (!menu) item.TextImageRelation = TextImageRelation.ImageAboveText;
            int index = before == null || before is bool ? controls.Count : Math.Min(Convert.ToInt32(before) - 1, controls.Count);
            controls.Insert(index, control);
            items.Insert(index, item);
            return control;
        }

        public int Count => controls.Count;

        public IEnumerator<CommandBarControl> GetEnumerator() => controls.GetEnumerator();

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    /// <summary>A tool bar, menu bar or popup bar.</summary>
    public class CommandBar
    {
        internal readonly CommandBars Owner;
        private bool visible = true;

        internal CommandBar(CommandBars owner, ToolStripItemCollection items, bool menu)
        {
            Owner = owner;
            Controls = new CommandBarControls(owner, items, menu);
        }

        /// <summary>The window the bar is drawn in; Nothing for a popup bar.</summary>
        internal Control View { get; set; }

        public CommandBarControls Controls { get; }

        public bool Visible
        {
            get => View == null ? visible : View.Visible;
            set { visible = value; if (View != null) View.Visible = value; }
        }

        public int Width => View?.Width ?? 0;

        public int hWnd => View == null ? 0 : (int)View.Handle;

        public bool ShowExpandButton { get; set; } = true;

        public bool Customizable { get; set; } = true;

        public XTPToolBarFlags DockingFlags { get; private set; }

        public void EnableDocking(XTPToolBarFlags flags) => DockingFlags = flags;

        public void SetIconSize(int width, int height)
        {
            if (Controls.FirstOrDefault()?.Item.Owner is ToolStrip strip) strip.ImageScalingSize = new Size(width, height);
        }

        /// <summary>The bar's window rectangle in screen coordinates.</summary>
        public void GetWindowRect(ref int left, ref int top, ref int right, ref int bottom)
        {
            Rectangle r = View == null ? Rectangle.Empty : View.RectangleToScreen(View.ClientRectangle);
            left = r.Left; top = r.Top; right = r.Right; bottom = r.Bottom;
        }

        internal virtual IEnumerable<CommandBarControl> Descendants() => Controls.SelectMany(c => c.WithDescendants());
    }

    public class RibbonGroup
    {
        private readonly CommandBarControls controls;

        internal RibbonGroup(CommandBars owner, string caption, int id)
        {
            Id = id;
            var strip = new ToolStrip { GripStyle = ToolStripGripStyle.Hidden, Dock = DockStyle.None, AutoSize = true, CanOverflow = false, Location = new Point(4, 18), BackColor = SystemColors.Window };
            View = new GroupBox { Text = caption, AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink, MinimumSize = new Size(60, 88) };
            View.Controls.Add(strip);
            controls = new CommandBarControls(owner, strip.Items, false);
        }

        internal GroupBox View { get; }

        public int Id { get; }

        public string Caption { get => View.Text; set => View.Text = value; }

        public bool Visible { get => View.Visible; set => View.Visible = value; }

        public CommandBarControl Add(XTPControlType type, int id, string caption, object before = null, object temporary = null)
        {
            CommandBarControl control = controls.Add(type, id, caption, before, temporary);
            control.RibbonGroup = this;
            return control;
        }

        internal IEnumerable<CommandBarControl> Descendants() => controls.SelectMany(c => c.WithDescendants());
    }

    public class RibbonGroups : IEnumerable<RibbonGroup>
    {
        private readonly CommandBars owner;
        private readonly FlowLayoutPanel panel;
        private readonly List<RibbonGroup> groups = new List<RibbonGroup>();

        internal RibbonGroups(CommandBars owner, FlowLayoutPanel panel)
        {
            this.owner = owner;
            this.panel = panel;
        }

        /// <summary>Adds a group; id is the group's own id.</summary>
        public RibbonGroup AddGroup(string caption, int id)
        {
            var group = new RibbonGroup(owner, caption, id);
            groups.Add(group);
            panel.Controls.Add(group.View);
            return group;
        }

        public int Count => groups.Count;

        public IEnumerator<RibbonGroup> GetEnumerator() => groups.GetEnumerator();

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class RibbonTab
    {
        internal RibbonTab(CommandBars owner, string caption, ToolStripButton header)
        {
            Header = header;
            Page = new FlowLayoutPanel { Dock = DockStyle.Fill, WrapContents = false, Visible = false };
            Groups = new RibbonGroups(owner, Page);
        }

        internal ToolStripButton Header { get; }

        internal FlowLayoutPanel Page { get; }

        public string Caption { get => Header.Text; set => Header.Text = value; }

        public RibbonGroups Groups { get; }
    }

    public class RibbonBar : CommandBar
    {
        private readonly ToolStrip header;
        private readonly Panel body;
        private readonly List<RibbonTab> tabs = new List<RibbonTab>();
        private CommandBarPopup systemButton;

        internal RibbonBar(CommandBars owner, ToolStrip header) : base(owner, header.Items, false)
        {
            this.header = header;
            header.GripStyle = ToolStripGripStyle.Hidden;
            header.Dock = DockStyle.Top;
            body = new Panel { Dock = DockStyle.Fill, BackColor = SystemColors.Window };
            View = new Panel { Dock = DockStyle.Fill };
            View.Controls.Add(body);
            View.Controls.Add(header);
            ControlQuickAccess = new CommandBarControl(owner, XTPControlType.xtpControlButton, 0, new ToolStripButton());
        }

        public CommandBarControl ControlQuickAccess { get; }

        public bool AllowQuickAccessCustomization { get; set; } = true;

        public bool AllowQuickAccessDuplicates { get; set; } = true;

        public bool ShowQuickAccess { get; set; } = true;

        /// <summary>The ribbon's system (File) button, added the first time it is asked for.</summary>
        public CommandBarPopup AddSystemButton()
        {
            if (systemButton == null)
            {
                var item = new ToolStripDropDownButton { ShowDropDownArrow = false, BackColor = SystemColors.Highlight, ForeColor = SystemColors.HighlightText };
                header.Items.Insert(0, item);
                systemButton = new CommandBarPopup(Owner, 0, item);
            }
            return systemButton;
        }

        /// <summary>Inserts a tab at the 0-based index; the first tab is shown.</summary>
        public RibbonTab InsertTab(int index, string caption)
        {
            var headerButton = new ToolStripButton(caption);
            var tab = new RibbonTab(Owner, caption, headerButton);
            index = Math.Min(index, tabs.Count);
            tabs.Insert(index, tab);
            header.Items.Insert(index + (systemButton == null ? 0 : 1), headerButton);
            body.Controls.Add(tab.Page);
            headerButton.Click += (s, e) => SelectTab(tab);
            if (tabs.Count == 1) SelectTab(tab);
            return tab;
        }

        private void SelectTab(RibbonTab selected)
        {
            foreach (RibbonTab tab in tabs)
            {
                tab.Header.Checked = tab == selected;
                tab.Page.Visible = tab == selected;
            }
        }

        internal override IEnumerable<CommandBarControl> Descendants()
        {
            IEnumerable<CommandBarControl> all = tabs.SelectMany(t => t.Groups).SelectMany(g => g.Descendants());
            return systemButton == null ? all : systemButton.WithDescendants().Concat(all);
        }
    }

    /// <summary>A backstage tab: a page (a window of the program) shown beside the backstage commands.</summary>
    public class RibbonBackstageTab : CommandBarControl
    {
        private readonly RibbonBackstageView view;

        internal RibbonBackstageTab(CommandBars owner, RibbonBackstageView view, int id, ToolStripItem item, Control page) : base(owner, XTPControlType.xtpControlButton, id, item)
        {
            this.view = view;
            Page = page;
        }

        internal Control Page { get; }

        /// <summary>The tab shown when the backstage opens.</summary>
        public bool DefaultItem { get; set; }

        internal override void OnClick() => view.SelectTab(this);
    }

    public class RibbonBackstageView : CommandBar
    {
        private readonly ToolStrip commands;
        private readonly Panel pageArea;
        private readonly List<RibbonBackstageTab> tabs = new List<RibbonBackstageTab>();

        internal RibbonBackstageView(CommandBars owner, ToolStrip commands) : base(owner, commands.Items, false)
        {
            this.commands = commands;
            commands.Dock = DockStyle.Left;
            commands.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow;
            commands.GripStyle = ToolStripGripStyle.Hidden;
            var back = new ToolStripButton("\u2190") { AutoToolTip = false };
            back.Click += (s, e) => owner.ShowBackstage(null);
            commands.Items.Add(back);
            pageArea = new Panel { Dock = DockStyle.Fill, BackColor = Color.White };
            View = new Panel { Dock = DockStyle.Fill };
            View.Controls.Add(pageArea);
            View.Controls.Add(commands);
        }

        public CommandBarControl AddCommand(int id, string caption) => Controls.Add(XTPControlType.xtpControlButton, id, caption);

        /// <summary>Adds a tab showing the window whose handle is hwnd.</summary>
        public RibbonBackstageTab AddTab(int id, string caption, int hwnd)
        {
            var item = new ToolStripButton(caption);
            commands.Items.Add(item);
            var tab = new RibbonBackstageTab(Owner, this, id, item, Control.FromHandle(new IntPtr(hwnd)));
            tabs.Add(tab);
            return tab;
        }

        internal void SelectTab(RibbonBackstageTab selected)
        {
            pageArea.Controls.Clear();
            foreach (RibbonBackstageTab tab in tabs) ((ToolStripButton)tab.Item).Checked = tab == selected;
            if (selected?.Page == null) return;
            if (selected.Page is Form form) form.TopLevel = false;
            selected.Page.Dock = DockStyle.Fill;
            pageArea.Controls.Add(selected.Page);
            selected.Page.Show();
        }

        internal void ShowDefault() => SelectTab(tabs.FirstOrDefault(t => t.DefaultItem) ?? tabs.FirstOrDefault());

        internal override IEnumerable<CommandBarControl> Descendants() => base.Descendants().Concat(tabs);
    }

    public class CommandBarAction
    {
        private readonly CommandBars owner;
        private bool enabled = true;

        internal CommandBarAction(CommandBars owner, int id, string caption, string tooltipText, string descriptionText, string category)
        {
            this.owner = owner;
            Id = id;
            Caption = caption;
            TooltipText = tooltipText;
            DescriptionText = descriptionText;
            Category = category;
        }

        public int Id { get; }
        public string Caption { get; set; }
        public string TooltipText { get; set; }
        public string DescriptionText { get; set; }
        public string Category { get; set; }

        /// <summary>Enables or disables every control of the action's id.</summary>
        public bool Enabled
        {
            get => enabled;
            set
            {
                enabled = value;
                foreach (CommandBarControl control in owner.AllControls().Where(c => c.Id == Id)) control.Enabled = value;
            }
        }
    }

    public class CommandBarActions
    {
        private readonly CommandBars owner;
        private readonly Dictionary<int, CommandBarAction> actions = new Dictionary<int, CommandBarAction>();

        internal CommandBarActions(CommandBars owner) { this.owner = owner; }

        public CommandBarAction Add(int id, string caption, string tooltipText, string descriptionText, string category)
        {
            var action = new CommandBarAction(owner, id, caption, tooltipText, descriptionText, category);
            actions[id] = action;
            return action;
        }

        /// <summary>The action of that id, or Nothing.</summary>
        public CommandBarAction Action(int id) => actions.TryGetValue(id, out CommandBarAction action) ? action : null;

        public int Count => actions.Count;
    }

    public class KeyBindings
    {
        /// <summary>Flags of a binding: FSHIFT, FCONTROL and FALT as in a Windows accelerator table.</summary>
        private const int FSHIFT = 4, FCONTROL = 8, FALT = 16;
        private readonly List<(int flags, int key, int command)> bindings = new List<(int, int, int)>();

        public void Add(int fVirt, int key, int cmd) => bindings.Add((fVirt & (FSHIFT | FCONTROL | FALT), key, cmd));

        public int Count => bindings.Count;

        /// <summary>The command bound to the key and modifiers, or 0.</summary>
        internal int Find(Keys keyData)
        {
            int flags = ((keyData & Keys.Shift) != 0 ? FSHIFT : 0) | ((keyData & Keys.Control) != 0 ? FCONTROL : 0) | ((keyData & Keys.Alt) != 0 ? FALT : 0);
            int key = (int)(keyData & Keys.KeyCode);
            return bindings.Where(b => b.flags == flags && b.key == key).Select(b => b.command).FirstOrDefault();
        }
    }

    public class CommandBarsOptions
    {
        public bool UseSharedImageList { get; set; } = true;
    }

    public class PaintManager
    {
        private readonly Control view;

        internal PaintManager(Control view) { this.view = view; }

        /// <summary>Redraws the bars with the current settings.</summary>
        public void RefreshMetrics() => view?.Invalidate(true);
    }

    public class TabPaintManager
    {
        public XTPTabAppearanceStyle Appearance { get; set; }
    }

    /// <summary>The tabbed workspace of an MDI frame; the stand-in shows none, so CommandBars.TabWorkspace stays Nothing.</summary>
    public class TabWorkspace
    {
        public TabPaintManager PaintManager { get; } = new TabPaintManager();

        public void Refresh() { }
    }

    [Guid("6d6b13a0-de4a-4d70-9c6f-3a2b9c27eb96")]
    public class CommandBars : Control, IConnectionPointContainer, IMessageFilter
    {
        private const int RibbonHeight = 124;
        private const int WM_KEYDOWN = 0x100, WM_SYSKEYDOWN = 0x104;
        private readonly EventSinks<_DCommandBarsEvents> sinks;
        private readonly List<CommandBar> bars = new List<CommandBar>();
        private CommandBar activeMenuBar;
        private Form window;
        private Control backstage;

        public CommandBars()
        {
            sinks = new EventSinks<_DCommandBarsEvents>(this);
            Actions = new CommandBarActions(this);
            PaintManager = new PaintManager(this);
            // A new control holds a menu bar, the first of its bars.
            var menuStrip = new MenuStrip();
            AddBar(new CommandBar(this, menuStrip.Items, false) { View = menuStrip });
        }

        public CommandBar ActiveMenuBar => activeMenuBar;

        public CommandBarActions Actions { get; }

        public bool ActionsEnabled { get; private set; }

        public KeyBindings KeyBindings { get; } = new KeyBindings();

        public CommandBarsOptions Options { get; } = new CommandBarsOptions();

        public PaintManager PaintManager { get; }

        public TabWorkspace TabWorkspace => null;

        public XTPVisualTheme VisualTheme { get; set; }

        /// <summary>The icons the controls show, looked up by icon id.</summary>
        public ImageManagerIcons Icons { get; set; }

        /// <summary>The bar at the 1-based index.</summary>
        public CommandBar Item(int index) => bars[index - 1];

        public int Count => bars.Count;

        public void EnableActions() => ActionsEnabled = true;

        public RibbonBar AddRibbonBar(string name)
        {
            var ribbon = new RibbonBar(this, new ToolStrip());
            ribbon.View.Name = name;
            AddBar(ribbon);
            RecalcLayout();
            return ribbon;
        }

        /// <summary>A new bar of the class named; "CXTPRibbonBackstageView" makes a backstage view.</summary>
        public CommandBar CreateCommandBar(string className) =>
            className == "CXTPRibbonBackstageView" ? new RibbonBackstageView(this, new ToolStrip()) : new CommandBar(this, new ToolStrip().Items, false);

        public void DeleteAll()
        {
            foreach (CommandBar bar in bars) if (bar.View != null) Controls.Remove(bar.View);
            bars.Clear();
            activeMenuBar = null;
        }

        /// <summary>
        /// The first control with the id (and of the type, when given) on any bar, popup or backstage; Nothing if
        /// there is none. visible True skips hidden controls.
        /// </summary>
        public CommandBarControl FindControl(object type = null, object id = null, object visible = null, object recursive = null)
        {
            IEnumerable<CommandBarControl> found = Convert.ToBoolean(recursive ?? false)
                ? AllControls()
                : bars.SelectMany(b => b.Controls);
            if (type != null) found = found.Where(c => c.Type == (XTPControlType)Convert.ToInt32(type));
            if (id != null) found = found.Where(c => c.Id == Convert.ToInt32(id));
            if (visible != null && Convert.ToBoolean(visible)) found = found.Where(c => c.Visible);
            return found.FirstOrDefault();
        }

        /// <summary>Shows the bars at the top of the window whose handle is given; its key bindings then work there.</summary>
        public void AttachToWindow(int hwnd)
        {
            window = FromHandle(new IntPtr(hwnd))?.FindForm();
            Application.RemoveMessageFilter(this);
            Application.AddMessageFilter(this);
            RecalcLayout();
        }

        /// <summary>Sizes the host of the bars to the active menu bar, across the top of its window.</summary>
        public void RecalcLayout()
        {
            Control host = Parent ?? this;
            if (window == null) return;
            host.Dock = DockStyle.Top;
            host.Height = activeMenuBar is RibbonBar ? RibbonHeight : activeMenuBar?.View?.PreferredSize.Height ?? 0;
        }

        internal IEnumerable<CommandBarControl> AllControls() => bars.SelectMany(b => b.Descendants());

        internal void RaiseExecute(CommandBarControl control)
        {
            ShowBackstage(null);
            sinks.Raise(s => s.Execute(control));
        }

        internal void RaiseControlSelected(CommandBarControl control) => sinks.Raise(s => s.ControlSelected(control));

        /// <summary>Shows the backstage view over the whole window, or hides the one shown when view is Nothing.</summary>
        internal void ShowBackstage(RibbonBackstageView view)
        {
            backstage?.Parent?.Controls.Remove(backstage);
            backstage = view?.View;
            if (view == null) return;
            Control over = window ?? FindForm() ?? (Control)this;
            over.Controls.Add(backstage);
            backstage.BringToFront();
            view.ShowDefault();
        }

        private void AddBar(CommandBar bar)
        {
            bars.Add(bar);
            if (bar is RibbonBar || activeMenuBar == null)
            {
                if (activeMenuBar?.View != null) Controls.Remove(activeMenuBar.View);
                activeMenuBar = bar;
                bar.View.Dock = DockStyle.Fill;
                Controls.Add(bar.View);
            }
        }

        bool IMessageFilter.PreFilterMessage(ref Message m)
        {
            if ((m.Msg != WM_KEYDOWN && m.Msg != WM_SYSKEYDOWN) || window == null || IsDisposed) return false;
            if (FromHandle(m.HWnd)?.FindForm() != window) return false;
            int command = KeyBindings.Find((Keys)(int)m.WParam | ModifierKeys);
            if (command == 0) return false;
            RaiseExecute(FindControl(null, command, null, true) ?? new CommandBarControl(this, XTPControlType.xtpControlButton, command, new ToolStripButton()));
            return true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) Application.RemoveMessageFilter(this);
            base.Dispose(disposing);
        }

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP) => ppCP = sinks.Find(riid);

        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotSupportedException();
    }

    public interface CommandBarsGlobalSettings
    {
        ResourceImages ResourceImages { get; }
    }

    public class CommandBarsGlobalSettingsClass : CommandBarsGlobalSettings
    {
        public ResourceImages ResourceImages { get; } = new ResourceImages();
    }

    /// <summary>The style (skin) the bars are drawn with: a style library and the INI file within it.</summary>
    public class ResourceImages
    {
        public string FileName { get; private set; }
        public string IniFileName { get; private set; }

        /// <summary>Takes the style when the library file exists; False leaves the one in use.</summary>
        public bool LoadFromFile(string fileName, string iniFileName)
        {
            if (!System.IO.File.Exists(fileName)) return false;
            FileName = fileName;
            IniFileName = iniFileName;
            return true;
        }
    }
}
