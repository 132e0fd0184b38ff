// Stand-in for DevExpress.XtraBars (DevExpress WinForms): PopupMenu, a context menu of bar item
// links shown as a ContextMenuStrip, and BarAndDockingController, which keeps appearance settings.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars
{
    public class PopupMenu : Component, ISupportInitialize
    {
        private ContextMenuStrip _strip;

        public void BeginInit() { }

        public void EndInit() { }

        private int _updating;
        internal static readonly List<PopupMenu> Open = new List<PopupMenu>();

        public PopupMenu() { }

        public PopupMenu(IContainer container) { container?.Add(this); }

        public PopupMenu(BarManager manager) { Ribbon = manager?.Ribbon; }

        public RibbonControl Ribbon { get; set; }
        public BarManager Manager => Ribbon?.Manager;
        public string Name { get; set; }
        public BarItemLinkCollection ItemLinks { get; } = new BarItemLinkCollection();
        public LinksInfo LinksPersistInfo => new LinksInfo(ItemLinks);
        public string MenuCaption { get; set; }
        public bool ShowCaption { get; set; }
        public bool Visible => _strip != null && _strip.Visible;

        /// <summary>Raised before the menu opens; setting Cancel keeps it shut.</summary>
        public event CancelEventHandler BeforePopup;
        public event EventHandler Popup;
        public event EventHandler CloseUp;

        public BarItemLink AddItem(BarItem item) => ItemLinks.Add(item);

        public void AddItems(BarItem[] items) => ItemLinks.AddRange(items);

        public void BeginUpdate() => _updating++;

        public void EndUpdate() => _updating = Math.Max(0, _updating - 1);

        public void ShowPopup(Point screenPoint)
        {
            var args = new CancelEventArgs();
            BeforePopup?.Invoke(this, args);
            if (args.Cancel) return;
            HidePopup();
            _strip = new ContextMenuStrip();
            if (ShowCaption && !string.IsNullOrEmpty(MenuCaption))
            {
                _strip.Items.Add(new ToolStripLabel(MenuCaption) { Font = new Font(_strip.Font, FontStyle.Bold) });
                _strip.Items.Add(new ToolStripSeparator());
            }
            StripBuilder.Fill(_strip.Items, ItemLinks, Ribbon, true);
            _strip.Closed += (s, e) => CloseUp?.Invoke(this, EventArgs.Empty);
            Popup?.Invoke(this, EventArgs.Empty);
            _strip.Show(screenPoint);
            Open.Add(this);
        }

        public void ShowPopup(object manager, Point screenPoint) => ShowPopup(screenPoint);

        /// <summary>Shows the menu below a control.</summary>
        public void ShowPopup(Control control) => ShowPopup(control.PointToScreen(new Point(0, control.Height)));

        public void HidePopup()
        {
            if (_strip == null) return;
            var strip = _strip;
            _strip = null;
            Open.Remove(this);
            strip.Close();
            strip.Dispose();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) HidePopup();
            base.Dispose(disposing);
        }
    }

    /// <summary>The owner of a set of bar items; a ribbon has one.</summary>
    public class BarManager : Component
    {
        public BarManager() { }

        internal BarManager(RibbonControl ribbon) { Ribbon = ribbon; }

        public RibbonControl Ribbon { get; }

        public bool ShowScreenTipsInMenus { get; set; }

        /// <summary>Closes the open popup menus of this manager.</summary>
        public void CloseMenus()
        {
            foreach (var menu in PopupMenu.Open.Where(m => m.Manager == this).ToList()) menu.HidePopup();
        }

        public void ClosePopupForms() => CloseMenus();
    }

    public class BarAndDockingController : Component, ISupportInitialize
    {
        public BarAndDockingController() { }

        public BarAndDockingController(IContainer container) { container?.Add(this); }

        public RibbonAppearances AppearancesRibbon { get; } = new RibbonAppearances();
        public BarPropertiesBar PropertiesBar { get; } = new BarPropertiesBar();

        public void BeginInit() { }
        public void EndInit() { }
    }

    public class RibbonAppearances
    {
        public AppearanceObject FormCaption { get; } = new AppearanceObject();
        public AppearanceObject Item { get; } = new AppearanceObject();
        public AppearanceObject PageHeader { get; } = new AppearanceObject();
    }

    public class BarPropertiesBar
    {
        public bool AllowLinkLighting { get; set; } = true;
    }
}
