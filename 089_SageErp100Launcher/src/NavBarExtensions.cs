/*
 * Gives a nav bar group's or link's position within its parent collection, and reads the launcher
 * element held in a link item's tag.
 */
using DevExpress.XtraNavBar;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
    public static class NavBarGroupExtension
    {
        public static int Index(this NavBarGroup group)
        {
            return group.NavBar.Groups.IndexOf(group);
        }
    }

    public static class NavBarItemLinkExtension
    {
        public static int Index(this NavBarItemLink link)
        {
            return link.Group.ItemLinks.IndexOf(link);
        }

        public static ILauncherElement Element(this NavBarItemLink link)
        {
            // Null when the link, its item or the tag is null, or the tag is not an
            // ILauncherElement.
            return link?.Item?.Tag != null ? link.Item.Tag as ILauncherElement : null;
        }
    }
}
