/*
 * Builds a ribbon page's menu from a tree of launcher elements. The current module element becomes
 * one group, each visible child that has children becomes a large drop-down, and each visible
 * grandchild becomes a button. Bind stores the page and list and picks the first module. Setting
 * ModuleElement or ModuleId switches module and rebuilds, and Refresh rebuilds in place. All state
 * is static, so one page is bound at a time, and button clicks reach OnExecuteItem with the
 * clicked item's element.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Docking;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraNavBar;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Ribbon helper
    /// </summary>
    public static partial class RibbonTaskHelper
    {
        private static IList<ILauncherElement> _elements;
        private static ILauncherElement _moduleElement;
        private static RibbonPage _page;
        private static bool _isBound;
        public static EventHandler<ILauncherElement> OnExecuteItem;

        private static void BarItemInvoke(object sender, ItemClickEventArgs e)
        {
            if (e.Item == null) { return; }
            if (OnExecuteItem != null)
                OnExecuteItem(sender, e.Item.Element());
        }

        private static void LoadMenus()
        {
            // Nothing is built before Bind has succeeded or while no module is chosen.
            if (!_isBound) { return; }
            if (_moduleElement == null) { return; }

            // Clear runs before every rebuild.
            Clear();

            var group = new RibbonPageGroup(_moduleElement.Description)
            {
                ShowCaptionButton = false
            };

            _page.Groups.Add(group);

            foreach (var subMenu in _moduleElement.Children)
            {
                // Hidden submenus and ones with no children are skipped, so no empty drop-down is
                // added.
                if (subMenu.Children.Count == 0 || !subMenu.Visible) { continue; }
                 var subItem = subMenu.AttachUi(new BarSubItem());
                subItem.SuperTip = ToolTipHelper.CreateToolTip(subMenu);
                subItem.RibbonStyle = RibbonItemStyles.Large;

                foreach (var menu in subMenu.Children)
                {
                    if (!menu.Visible) { continue; }

                    var item = menu.AttachUi(new BarButtonItem());
                    item.SuperTip = ToolTipHelper.CreateToolTip(menu);
                    item.ItemClick += BarItemInvoke;
                    subItem.AddItem(item);
                    // Each button is registered with the ribbon as well as placed under its
                    // drop-down.
                    _page.Ribbon.Items.Add(item);
                }

                group.ItemLinks.Add(subItem);
            }
        }

        public static void Bind(RibbonPage ribbonPage, IList<ILauncherElement> elements)
        {
            if (ribbonPage == null) { throw new ArgumentNullException("ribbonPage"); }
            if (elements == null) { throw new ArgumentNullException("elements"); }

            try
            {
                _page = ribbonPage;
                _elements = elements;
                // Lowest NaturalOrder wins: orders 3, 1, 2 select the element with 1. An empty
                // list gives null, and LoadMenus then builds nothing.
                _moduleElement = _elements.OrderBy(e => e.NaturalOrder).FirstOrDefault();
                _isBound = true;
            }
            finally
            {
                // Runs in finally, but it only builds when _isBound was reached and a module
                // exists.
                LoadMenus();
            }
        }

        public static void Refresh()
        {
            LoadMenus();
        }

        public static ILauncherElement ModuleElement
        {
            get { return _moduleElement; }
            set
            {
                // Null is ignored, so the module cannot be cleared, and the same Id skips a
                // rebuild.
                if (value == null) { return; }
                if (_moduleElement != null && _moduleElement.Id.Equals(value.Id)) { return; }

                _moduleElement = value;
                LoadMenus();
            }
        }

        public static string ModuleId
        {
            get { return _moduleElement?.Id; }
            set
            {
                // Ignored before Bind.
                if (_elements == null) { return; }

                // Matching ignores case, so "sales" selects "SALES". No match or a null value
                // yields null, which the ModuleElement setter ignores, keeping the current module.
                ModuleElement =
                    _elements.FirstOrDefault(e => e.Id.Equals(value, StringComparison.OrdinalIgnoreCase));
            }
        }
    }
}
