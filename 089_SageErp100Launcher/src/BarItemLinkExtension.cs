/*
 * Reads the launcher element from the Tag of the item behind a bar link, returning null if the
 * link, its item or its Tag don't supply one.
 */
using DevExpress.XtraBars;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
	public static class BarItemLinkExtension
	{
		public static ILauncherElement Element(this BarItemLink link) => link?.Item?.Tag as ILauncherElement;
	}
}
