// Stands in for Telerik UI for WinForms' page view (Telerik.WinControls.UI.dll): RadPageView is a tab
// control whose pages (RadPageViewPage) are its tab pages, found by index or by name; its strip element
// keeps the strip buttons the forms ask for.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Telerik.WinControls.UI
{
    public enum PageViewMode { Strip, Stack, Outlook, ExplorerBar, Backstage }

    [Flags]
    public enum StripViewButtons { None = 0, Scroll = 1, Close = 2, ItemList = 4, All = -1 }

    /// <summary>A part of a page view's layout, as GetChildAt hands it out.</summary>
    public class RadElement { }

    public class RadPageViewStripElement : RadElement
    {
        public StripViewButtons StripButtons { get; set; }
    }

    public class RadPageViewPage : TabPage
    {
        /// <summary>Size of the page's item in the strip.</summary>
        public SizeF ItemSize { get; set; }
    }

    public class RadPageViewPageCollection
    {
        private readonly TabControl.TabPageCollection pages;

        internal RadPageViewPageCollection(TabControl.TabPageCollection pages) { this.pages = pages; }

        public RadPageViewPage this[int index] => (RadPageViewPage)pages[index];

        /// <summary>The page of that name, or Nothing.</summary>
        public RadPageViewPage this[string name] => (RadPageViewPage)pages[name];

        public int Count => pages.Count;

        public void Add(RadPageViewPage page) => pages.Add(page);

        public void Clear() => pages.Clear();
    }

    public class RadPageView : TabControl, System.ComponentModel.ISupportInitialize
    {
        private readonly RadPageViewStripElement strip = new RadPageViewStripElement();

        public RadPageView() { Pages = new RadPageViewPageCollection(TabPages); }

        public RadPageViewPageCollection Pages { get; }

        public RadPageViewPage SelectedPage
        {
            get => (RadPageViewPage)SelectedTab;
            set => SelectedTab = value;
        }

        public PageViewMode ViewMode { get; set; } = PageViewMode.Strip;

        /// <summary>Index 0 is the strip that holds the page items.</summary>
        public RadElement GetChildAt(int index) => index == 0 ? strip : null;

        public void BeginInit() { }

        public void EndInit() { }
    }
}
