// Stands in for DevExpress WPF 12.1 navigation bar (DevExpress.Xpf.NavBar.v12.1): the bar is a
// stack of expanders (groups), each listing its items; expanding a group makes it the active one,
// picking an item selects it; the explorer-bar view raises the two events.
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.devexpress.com/winfx/2008/xaml/navbar", "DevExpress.Xpf.NavBar")]

namespace DevExpress.Xpf.NavBar
{
    [ContentProperty("Groups")]
    public class NavBarControl : StackPanel
    {
        private NavBarGroup activeGroup;

        public NavBarControl()
        {
            Groups.CollectionChanged += (s, e) =>
            {
                foreach (NavBarGroup group in e.NewItems ?? new NavBarGroup[0])
                {
                    group.NavBar = this;
                    Children.Add(group);
                }
            };
        }

        public ObservableCollection<NavBarGroup> Groups { get; } = new ObservableCollection<NavBarGroup>();

        public ExplorerBarView View { get; set; }

        public NavBarGroup ActiveGroup
        {
            get { return activeGroup; }
            set
            {
                if (activeGroup == value)
                    return;
                activeGroup = value;
                if (View != null && value != null)
                    View.OnActiveGroupChanged(this, new NavBarActiveGroupChangedEventArgs(value));
            }
        }
    }

    [ContentProperty("Items")]
    public class NavBarGroup : Expander
    {
        private readonly ListBox list = new ListBox { BorderThickness = new Thickness(0) };

        public NavBarGroup()
        {
            Content = list;
            Items.CollectionChanged += (s, e) =>
            {
                foreach (NavBarItem item in e.NewItems ?? new NavBarItem[0])
                    list.Items.Add(item);
            };
            Expanded += (s, e) => { if (NavBar != null) NavBar.ActiveGroup = this; };
            list.SelectionChanged += (s, e) =>
            {
                if (list.SelectedItem is NavBarItem item && NavBar != null && NavBar.View != null)
                    NavBar.View.OnItemSelected(NavBar, new NavBarItemSelectedEventArgs(this, item));
            };
        }

        internal NavBarControl NavBar { get; set; }

        public ObservableCollection<NavBarItem> Items { get; } = new ObservableCollection<NavBarItem>();

        public int SelectedItemIndex { get { return list.SelectedIndex; } set { list.SelectedIndex = value; } }
    }

    public class NavBarItem : ListBoxItem { }

    public class NavBarItemSelectedEventArgs : EventArgs
    {
        public NavBarItemSelectedEventArgs(NavBarGroup group, NavBarItem item) { Group = group; Item = item; }
        public NavBarGroup Group { get; }
        public NavBarItem Item { get; }
    }

    public class NavBarActiveGroupChangedEventArgs : EventArgs
    {
        public NavBarActiveGroupChangedEventArgs(NavBarGroup group) { Group = group; }
        public NavBarGroup Group { get; }
    }

    public delegate void NavBarItemSelectedEventHandler(object sender, NavBarItemSelectedEventArgs e);
    public delegate void NavBarActiveGroupChangedEventHandler(object sender, NavBarActiveGroupChangedEventArgs e);

    public class ExplorerBarView : DependencyObject
    {
        public event NavBarItemSelectedEventHandler ItemSelected;
        public event NavBarActiveGroupChangedEventHandler ActiveGroupChanged;

        internal void OnItemSelected(object sender, NavBarItemSelectedEventArgs e)
        {
            if (ItemSelected != null)
                ItemSelected(sender, e);
        }

        internal void OnActiveGroupChanged(object sender, NavBarActiveGroupChangedEventArgs e)
        {
            if (ActiveGroupChanged != null)
                ActiveGroupChanged(sender, e);
        }
    }
}
