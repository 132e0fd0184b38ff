/*
 * Drives a nav bar of launcher tasks from shared static state. Bind stores the controls and
 * elements, picks a module, hooks drawing, expand/collapse and search events, and builds the
 * unfiltered view: one group per child of the current module, listing its non-module children.
 * Typing in the search box rebuilds the bar from every element, keeping tasks whose descriptions
 * hold every search word. Clearing the box restores the unfiltered view. Clicks go to
 * OnExecuteItem, and group expansion is saved to elements only while unfiltered.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;
using DevExpress.Skins;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors;
using DevExpress.XtraNavBar;
using DevExpress.XtraNavBar.ViewInfo;

using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Launcher.State;

namespace Sage.Erp100.Launcher
{
    public static class NavTaskHelper
    {
        private static RibbonControl _ribbon;
        private static NavBarControl _control;
        private static SearchControl _filterControl;
        private static IList<ILauncherElement> _elements;
        private static ILauncherElement _moduleElement;
        /// <summary>
        /// True while search results are shown; it stops expansion from being saved and tells the
        /// search handler whether clearing must rebuild.
        /// </summary>
        private static bool _filtered;
        /// <summary>
        /// Set at the end of Bind; Refresh and ApplyFilter do nothing before then.
        /// </summary>
        private static bool _isBound = false;

        /// <summary>
        /// Receives the clicked link's element, which is null if the item's tag holds no
        /// ILauncherElement.
        /// </summary>
        public static EventHandler<ILauncherElement> OnExecuteItem;

        /// <summary>
        /// Unhooks the click handler from every item before removing the groups; the groups are
        /// cleared even if unhooking throws.
        /// </summary>
        private static void Clear()
        {
            try
            {
                foreach (NavBarGroup group in _control.Groups)
                {
                    foreach (NavBarItemLink itemLink in group.ItemLinks)
                    {
                        itemLink.Item.LinkClicked -= NavItemInvoke;
                    }
                }
            }
            finally
            {
                _control.Groups.Clear();
            }
        }

        private static void NavItemInvoke(object sender, NavBarLinkEventArgs e)
        {
            if ((e.Link == null) || (e.Link.Item == null))
                return;

            if (OnExecuteItem != null)
                OnExecuteItem(sender, e.Link.Element());
        }

        private static void ExpandFirstGroup(bool setState)
        {
            // Takes the first group with a visible task, so hidden empty groups are skipped; if
            // there is none, nothing opens.
            NavBarGroup navGroup = _control.Groups.FirstOrDefault(g => g.VisibleItemLinks.Count > 0);
            if (navGroup == null)
                return;

            navGroup.Expanded = true;

            // With setState false, as in search results, the group opens but the element's saved
            // Expanded flag is left alone.
            if (!setState)
                return;
            if (navGroup.Tag == null)
                return;

            ILauncherElement e = navGroup.Tag as ILauncherElement;
            if (e != null)
                e.Expanded = true;
        }

        private static void ControlOnGroupCollapsed(object sender, NavBarGroupEventArgs navBarGroupEventArgs)
        {
            NavBarGroup navBarGroup = navBarGroupEventArgs.Group;
            if (navBarGroup == null)
                return;

            // Collapsing groups in search results must not overwrite the expansion saved for the
            // unfiltered view.
            if (_filtered)
                return;

            if (navBarGroup.Tag == null)
                return;

            ILauncherElement launcherElement = navBarGroup.Tag as ILauncherElement;
            if (launcherElement != null)
                launcherElement.Expanded = false;
        }

        private static void ControlOnGroupExpanded(object sender, NavBarGroupEventArgs navBarGroupEventArgs)
        {
            NavBarGroup navBarGroup = navBarGroupEventArgs.Group;
            if (navBarGroup == null)
                return;

            if (_filtered)
                return;

            if (navBarGroup.Tag == null)
                return;

            ILauncherElement launcherElement = navBarGroup.Tag as ILauncherElement;
            if (launcherElement != null)
                launcherElement.Expanded = true;
        }

        private static void NavCustomDrawGroupCaption(object sender, CustomDrawNavBarElementEventArgs e)
        {
            // Example: bounds of 200 by 30 give a text area of 192 by 22 after a 4 pixel inset per
            // side; its left 16 pixels hold the +/- glyph and the caption gets the remaining 176.
            Rectangle rectangleFull = e.RealBounds;
            Rectangle rectText = rectangleFull;
            rectText.Inflate(-4, -4);

            using (SolidBrush defaultBrush = new SolidBrush(_ribbon.BackColor))
                e.Graphics.FillRectangle(defaultBrush, rectangleFull);

            using (SolidBrush defaultBrush = new SolidBrush(_ribbon.ForeColor))
            {
                NavGroupInfoArgs navGroupInfoArgs = e.ObjectInfo as NavGroupInfoArgs;
                if (navGroupInfoArgs != null)
                {
                    StringFormat textFormat = new StringFormat
                    {
                        Alignment = StringAlignment.Center,
                        LineAlignment = StringAlignment.Center
                    };

                    Rectangle expandRectangle = new Rectangle(rectText.Left, rectText.Top, 16, rectText.Size.Height);
                    rectText = new Rectangle(rectText.Left + 16, rectText.Top, rectText.Size.Width - 16, rectText.Size.Height);
                    e.Graphics.DrawString(navGroupInfoArgs.Group.Expanded ? "-" : "+", e.Appearance.Font, defaultBrush, expandRectangle, textFormat);

                    textFormat.Alignment = StringAlignment.Near;
                    textFormat.FormatFlags = StringFormatFlags.NoWrap;
                    e.Graphics.DrawString(navGroupInfoArgs.Group.Caption, e.Appearance.Font, defaultBrush, rectText, textFormat);
                }
            }

            // Marking the event handled stops the nav bar from drawing its own caption over this
            // one.
            e.Handled = true;
        }

        /// <summary>
        /// Loads the child tasks in navigator
        /// </summary>
        private static void LoadChildTasks(NavBarGroup group, ILauncherElement element, string[] filterValues = null)
        {
            if (group == null)
                throw new ArgumentNullException("group");

            if (element == null)
                throw new ArgumentNullException("element");

            if ((!element.HasChildren))
                return;

            // Module children are skipped. A null or empty filterValues shows every other child;
            // otherwise a child shows only if its lowered description contains every lowered word.
            foreach (ILauncherElement child in element.Children.Where(child => child.ElementType != ElementType.Module))
            {
                if ((filterValues != null) && (filterValues.Length > 0))
                {
                    bool show = true;
                    // Example: for words sales and ord, Sales Order Entry is shown, while Sales
                    // Invoice fails on ord and is skipped; a null description counts as empty and
                    // never matches.
                    foreach (string t in filterValues)
                    {
                        string description = child.Description ?? string.Empty;

                        show = description.ToLower().Contains(t.ToLower());
                        if (false == show)
                            break;
                    }
                    if (false == show)
                        continue; //Doesn't contain the filter 
                }

                // Each item gets a tooltip and the shared click handler, which Clear removes
                // again.
                NavBarItem navItem = child.AttachUi(new NavBarItem());
                navItem.SuperTip = ToolTipHelper.CreateToolTip(child);

                navItem.LinkClicked += NavItemInvoke;
                group.ItemLinks.Add(navItem);
            }
        }

        private static void ClearFilter()
        {
            // The handler is detached while the box is emptied so the change does not re-enter
            // FilterEditValueChanged; finally reattaches it and marks the view unfiltered even if
            // rebuilding throws.
            _filterControl.EditValueChanged -= FilterEditValueChanged;

            try
            {
                _filterControl.EditValue = string.Empty;

                Clear();

                _control.BeginUpdate();
                try
                {
                    // With no module the early return still reaches EndUpdate through finally,
                    // leaving an empty bar.
                    if (_moduleElement == null)
                        return;

                    bool anyExpanded = false;
                    foreach (ILauncherElement moduleChild in _moduleElement.Children)
                    {
                        // The Tag lets the expand/collapse handlers and ExpandFirstGroup save
                        // state on the element.
                        NavBarGroup navGroup = new NavBarGroup(moduleChild.Description)
                        {
                            Tag = moduleChild
                        };

                        navGroup.SuperTip = ToolTipHelper.CreateToolTip(moduleChild);

                        LoadChildTasks(_control.Groups.Add(navGroup), moduleChild, null);
                        // Groups without visible tasks are hidden; visible ones reopen if their
                        // element was saved as expanded, and if none was, the first group with
                        // tasks opens and is saved as expanded.
                        navGroup.Visible = navGroup.VisibleItemLinks.Count > 0;
                        if ((navGroup.Visible) && (moduleChild.Expanded))
                            navGroup.Expanded = anyExpanded = true;
                    }

                    if (false == anyExpanded)
                        //Expand the first group
                        ExpandFirstGroup(true);
                }
                finally
                {
                    _control.EndUpdate();
                }
            }
            finally
            {
                _filterControl.EditValueChanged += FilterEditValueChanged;
                _filtered = false;
            }
        }

        private static void ApplyFilter(string filterValue)
        {
            if (string.IsNullOrEmpty(filterValue) || !_isBound)
                return;

            Clear();

            _control.BeginUpdate();
            try
            {
                // split the filter value to search for 
                string[] filterValues = filterValue.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);

                // This searches every element, not just the current module, one level deeper: a
                // group per element, filled from each of its children. The groups carry no Tag, so
                // no expansion is saved.
                foreach (ILauncherElement element in _elements)
                {
                    NavBarGroup navGroup = _control.Groups.Add(new NavBarGroup(element.Description));
                    navGroup.SuperTip = ToolTipHelper.CreateToolTip(element);

                    foreach (ILauncherElement child in element.Children)
                        LoadChildTasks(navGroup, child, filterValues);

                    // Hide Group if nothing was added
                    navGroup.Visible = navGroup.VisibleItemLinks.Count > 0;
                }

                ExpandFirstGroup(false);
            }
            finally
            {
                _control.EndUpdate();
                // Set in finally, so a later empty search restores the unfiltered view even after
                // a failed rebuild.
                _filtered = true;
            }
        }

        private static void FilterEditValueChanged(object sender, EventArgs e)
        {
            TextEdit filterEdit = sender as TextEdit;
            if (filterEdit == null)
                return;

            if (string.IsNullOrEmpty(filterEdit.EditValue as string))
            {
                if (_filtered)
                    ClearFilter();
                return;
            }

            ApplyFilter(filterEdit.EditValue.ToString());
        }

        public static void Bind(RibbonControl ribbon, NavBarControl control, SearchControl filterControl, IList<ILauncherElement> elements)
        {
            if (ribbon == null)
                throw new ArgumentNullException("ribbon");

            if (control == null)
                throw new ArgumentNullException("control");

            if (filterControl == null)
                throw new ArgumentNullException("filterControl");

            if (elements == null)
                throw new ArgumentNullException("elements");

            try
            {
                _ribbon = ribbon;
                _control = control;
                _filterControl = filterControl;

                _elements = elements;
                // The element with the lowest NaturalOrder becomes the first module; an empty list
                // leaves it null and the bar empty.
                _moduleElement = _elements.OrderBy(e => e.NaturalOrder).FirstOrDefault();

                _control.CustomDrawGroupCaption += NavCustomDrawGroupCaption;
                _control.GroupExpanded += ControlOnGroupExpanded;
                _control.GroupCollapsed += ControlOnGroupCollapsed;

                _filterControl.EditValueChanged += FilterEditValueChanged;

                ClearFilter();
            }
            finally
            {
                _isBound = true;
            }
        }

        public static void Refresh()
        {
            if (_isBound)
                ClearFilter();
        }

        public static bool IsFiltered
        {
            get { return _filtered; }
        }

        public static ILauncherElement ModuleElement
        {
            get
            {
                return _moduleElement;
            }
            set
            {
                if (value == null)
                    return;

                // Null or an element with the current Id does nothing; any other element becomes
                // the module, empties the search box and rebuilds the bar.
                if ((_moduleElement != null) && (_moduleElement.Id.Equals(value.Id)))
                    return;

                _moduleElement = value;
                ClearFilter();
            }
        }

        public static string ModuleId
        {
            get
            {
                return _moduleElement == null ? null : _moduleElement.Id;
            }
            set
            {
                if (_elements == null)
                    return;

                // Id is matched ignoring case; with no match ModuleElement gets null and the
                // current module stays.
                ILauncherElement element = _elements.FirstOrDefault(e => e.Id.Equals(value, StringComparison.OrdinalIgnoreCase));
                ModuleElement = element;
            }
        }
    }
}
