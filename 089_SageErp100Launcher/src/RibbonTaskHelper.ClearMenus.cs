using System.Linq;
using DevExpress.XtraBars;

namespace Sage.Erp100.Launcher
{
    public static partial class RibbonTaskHelper
    {
        /// <summary>
        /// Removes the module's menu groups and the buttons LoadMenus registered with the ribbon.
        /// </summary>
        private static void Clear()
        {
            foreach (var group in _page.Groups.Cast<DevExpress.XtraBars.Ribbon.RibbonPageGroup>().ToList())
            {
                foreach (var link in group.ItemLinks.Cast<BarItemLink>().ToList())
                {
                    if (link.Item is BarSubItem subItem)
                    {
                        foreach (var item in subItem.ItemLinks.Cast<BarItemLink>().Select(l => l.Item).ToList())
                        {
                            _page.Ribbon.Items.Remove(item);
                        }
                    }
                }
                _page.Groups.Remove(group);
            }
        }
    }
}
