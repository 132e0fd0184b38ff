/*
 * Reads a bar item's Tag as a launcher element, or returns null when it isn't one.
 */
using DevExpress.XtraBars;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher
{
	public static class BarItemExtension
	{
		public static ILauncherElement Element(this BarItem item) => item?.Tag as ILauncherElement;
	}
}
