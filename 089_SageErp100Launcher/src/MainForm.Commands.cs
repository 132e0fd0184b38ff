/*
 * Handles the launcher's ribbon, navigation bar and window commands. Clicks on ribbon and nav
 * items resolve to an ILauncherElement and go to RoutedExecute, while the settings toggles only
 * flip _state flags. StateOnPropertyChanged reacts to those same property names by re-sorting
 * _moduleElements and refreshing the nav and ribbon helpers. Scaling clamps the chosen level to
 * what the screen can hold and updates the fonts, the PVXFONTPOINT user variable and the external
 * process. The WndProc override sends several private messages to their handlers and, when
 * _toolBarHeight is nonzero, fixes the window's height.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraBars.Ribbon.ViewInfo;
using DevExpress.XtraNavBar;
using DevExpress.XtraNavBar.ViewInfo;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Native;

namespace Sage.Erp100.Launcher;

public partial class MainForm : RibbonForm, ILauncher
{
	/// <summary>
	/// Draws a 1-pixel solid border on all four sides of searchTasks. It uses the skin's highlight
	/// colour while the editor has focus or the mouse is over it, and the disabled-control colour
	/// otherwise.
	/// </summary>
	private void SearchPaint(object sender, PaintEventArgs e)
	{
		DevExpress.Skins.Skin skin = DevExpress.Skins.CommonSkins.GetSkin(DevExpress.LookAndFeel.UserLookAndFeel.Default);
		Color color = (!searchTasks.EditorContainsFocus && !searchTasks.ClientRectangle.Contains(searchTasks.PointToClient(Control.MousePosition))) ? skin.Colors.GetColor(DevExpress.Skins.CommonColors.DisabledControl) : skin.Colors.GetColor(DevExpress.Skins.CommonColors.Highlight);
		ControlPaint.DrawBorder(e.Graphics, searchTasks.ClientRectangle, color, 1, ButtonBorderStyle.Solid, color, 1, ButtonBorderStyle.Solid, color, 1, ButtonBorderStyle.Solid, color, 1, ButtonBorderStyle.Solid);
	}

	private void CommandHandlerOnModuleChanged(object sender, ModuleEventArgs moduleEventArgs)
	{
		// CurrentModule becomes null when no element's TaskCommand equals the module id.
		// SetCurrentModule instead keeps the old value in that case.
		CurrentModule = _moduleElements.FirstOrDefault((ILauncherElement e) => e.TaskCommand.Equals(moduleEventArgs.ModuleId));
	}

	private void HelpItemClick(object sender, ItemClickEventArgs e)
	{
		CommandHandler.ExecuteTask(299);
	}

	private void SupportItemClick(object sender, ItemClickEventArgs e)
	{
		CommandHandler.PostExternal(new IntPtr(CommandMessageParams.Task), new IntPtr(TechId), true);
	}

	private void BarItemInvoke(object sender, ItemClickEventArgs e)
	{
		if (e.Item == null)
		{
			return;
		}
		// A Module element records its TaskCommand in NavTaskHelper.ModuleId before it runs, so
		// the nav helper follows the module picked from the ribbon.
		ILauncherElement launcherElement = e.Item.Element();
		if (launcherElement != null)
		{
			if (launcherElement.ElementType == ElementType.Module)
			{
				NavTaskHelper.ModuleId = launcherElement.TaskCommand;
			}
			RoutedExecute(launcherElement);
		}
	}

	private void NavItemInvoke(object sender, NavBarLinkEventArgs e)
	{
		// The nav pane popup is hidden first, so it goes away even when the link carries nothing
		// to run.
		if (navMain.NavPaneForm != null)
		{
			navMain.NavPaneForm.Hide();
		}
		if (e.Link == null || e.Link.Item == null || e.Link.Item.Tag == null)
		{
			return;
		}
		ILauncherElement launcherElement = e.Link.Element();
		if (launcherElement == null)
		{
			// A link with a tag but no element runs nothing. If its tag is the favorites group,
			// LoadFavoriteFolder is called with null.
			if (e.Link.Item.Tag.Equals(nbgFavorites))
			{
				LoadFavoriteFolder(null);
			}
			return;
		}
		// Favorite folders are loaded into the nav bar rather than executed.
		if (launcherElement.ElementType == ElementType.FavoriteFolder)
		{
			LoadFavoriteFolder(launcherElement);
			return;
		}
		if (launcherElement.ElementType == ElementType.Module)
		{
			NavTaskHelper.ModuleId = launcherElement.TaskCommand;
		}
		navMain?.NavPaneForm?.Close();
		pmWeb.Manager.CloseMenus();
		RoutedExecute(launcherElement);
	}

	private void ValidateCurrentModule()
	{
		// If the current module has become hidden, the first visible module is executed in its
		// place. Nothing happens when no module is visible or none is current.
		ILauncherElement launcherElement = _moduleElements.FirstOrDefault((ILauncherElement e) => e.Visible);
		if (launcherElement != null && CurrentModule != null && !CurrentModule.Visible)
		{
			RoutedExecute(launcherElement);
		}
	}

	private void SetCurrentModule(int moduleId)
	{
		// TaskCommand is converted with Convert.ToInt32, so it must hold a numeric value. An
		// unmatched id leaves CurrentModule unchanged.
		ILauncherElement launcherElement = _moduleElements.FirstOrDefault((ILauncherElement e) => Convert.ToInt32(e.TaskCommand) == moduleId);
		if (launcherElement != null)
		{
			CurrentModule = launcherElement;
		}
	}

	private void StateOnPropertyChanged(object sender, PropertyChangedEventArgs propertyChangedEventArgs)
	{
		// Changes that arrive before the module list is loaded, or after the form is closed or
		// disposed, are ignored.
		if (_moduleElements == null || _closed || base.IsDisposed)
		{
			return;
		}
		if (propertyChangedEventArgs.PropertyName.Equals("ToolBarMode"))
		{
			return;
		}
		// LegacyWeb does not return, so it also reaches the helper refresh at the end.
		if (propertyChangedEventArgs.PropertyName.Equals("LegacyWeb"))
		{
			cbDefaultContextMenus.Enabled = !_state.LegacyWeb;
		}
		if (propertyChangedEventArgs.PropertyName.Equals("AlphaSortModules"))
		{
			// A module re-sort rebuilds the module menu and returns without refreshing
			// NavTaskHelper or RibbonTaskHelper.
			_moduleElements.Sort(_state.AlphaSortModules ? ElementSortOrder.Alphabetical : ElementSortOrder.Default);
			LoadModuleMenu();
			return;
		}
		if (propertyChangedEventArgs.PropertyName.Equals("AlphaSortMenus"))
		{
			foreach (ILauncherElement moduleElement in _moduleElements)
			{
				moduleElement.Children.Sort(_state.AlphaSortMenus ? ElementSortOrder.Alphabetical : ElementSortOrder.Default);
			}
		}
		if (propertyChangedEventArgs.PropertyName.Equals("AlphaSortTasks"))
		{
			// Task sorting works one level deeper than menu sorting: it sorts the children of each
			// module's children.
			foreach (ILauncherElement item in _moduleElements.SelectMany((ILauncherElement module) => module.Children))
			{
				item.Children.Sort(_state.AlphaSortTasks ? ElementSortOrder.Alphabetical : ElementSortOrder.Default);
			}
		}
		// Any property name not handled above also reaches this refresh.
		NavTaskHelper.Refresh();
		RibbonTaskHelper.Refresh();
	}

	private void UseIEModeClick(object sender, ItemClickEventArgs e)
	{
		_state.LegacyWeb = !_state.LegacyWeb;
		_log.Info($"Internet Explorer mode setting changed to {_state.LegacyWeb}.");
	}

	private void UseDefaultContextMenus(object sender, ItemClickEventArgs e)
	{
		_state.EdgeDefaultContextMenus = !_state.EdgeDefaultContextMenus;
		_log.Info($"Use default context menus setting changed to {_state.EdgeDefaultContextMenus}.");
	}

	private void SortModulesItemClick(object sender, ItemClickEventArgs e)
	{
		// In non-subscription mode the check item is reset to unchecked and the setting is not
		// toggled. The same pattern holds for menus and tasks below.
		if (CommandHandler.NonSubscription)
		{
			cbSortModules.Checked = false;
			OnNonSubscription();
		}
		else
		{
			_state.AlphaSortModules = !_state.AlphaSortModules;
		}
	}

	private void SortMenusItemClick(object sender, ItemClickEventArgs e)
	{
		if (CommandHandler.NonSubscription)
		{
			cbSortMenus.Checked = false;
			OnNonSubscription();
		}
		else
		{
			_state.AlphaSortMenus = !_state.AlphaSortMenus;
		}
	}

	private void SortTasksItemClick(object sender, ItemClickEventArgs e)
	{
		if (CommandHandler.NonSubscription)
		{
			cbSortTasks.Checked = false;
			OnNonSubscription();
		}
		else
		{
			_state.AlphaSortTasks = !_state.AlphaSortTasks;
		}
	}

	private void OnScaleItemClick(object sender, ItemClickEventArgs e)
	{
		// The item's Tag must hold a number from 0 to 3. AdjustToolBarModeHeight runs even if
		// scaling throws.
		int scale = Convert.ToInt32(e.Item.Tag.ToString());
		try
		{
			SetApplicationScale(scale);
		}
		finally
		{
			AdjustToolBarModeHeight();
		}
	}

	private void OnMouseUp(object sender, MouseEventArgs e)
	{
		RibbonHitInfo ribbonHitInfo = ribbonControl.CalcHitInfo(e.Location);
		// The popup only opens for a right-click on empty ribbon space, not on items, pages,
		// categories or groups.
		if (e.Button != MouseButtons.Right || ribbonHitInfo.InItem || ribbonHitInfo.InPage || ribbonHitInfo.InPageCategory || ribbonHitInfo.InPageGroup)
		{
			return;
		}
		if (_state.ToolBarMode)
		{
			showQATBelow.Visibility = BarItemVisibility.Never;
			showQATAbove.Visibility = BarItemVisibility.Never;
		}
		else if (ribbonControl.ToolbarLocation == RibbonQuickAccessToolbarLocation.Above || ribbonControl.ToolbarLocation == RibbonQuickAccessToolbarLocation.Default)
		{
			showQATBelow.Visibility = BarItemVisibility.Always;
			showQATAbove.Visibility = BarItemVisibility.Never;
		}
		else
		{
			showQATBelow.Visibility = BarItemVisibility.Never;
			showQATAbove.Visibility = BarItemVisibility.Always;
		}
		ribbonMinimize.Checked = ribbonControl.Minimized;
		Point screen = ribbonControl.PointToScreen(e.Location);
		pmRibbon.ShowPopup(screen);
	}

	private void OnShowQATBelow(object sender, ItemClickEventArgs e)
	{
		ribbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Below;
	}

	private void OnShowQATAbove(object sender, ItemClickEventArgs e)
	{
		ribbonControl.ToolbarLocation = RibbonQuickAccessToolbarLocation.Default;
	}

	private void OnMinimizeRibbon(object sender, ItemClickEventArgs e)
	{
		ribbonControl.Minimized = !ribbonControl.Minimized;
	}

	/// <summary>
	/// Finds the largest scale at which at least 48 lines of that level's line height fit in the
	/// working area. For example, with a height of 1040 at 96 DPI, 1040/27 is about 38.5, so extra
	/// large is disabled. Then 1040/21 is about 49.5, so the maximum scale is 2 and a request for 3
	/// returns 2.
	/// </summary>
	private int RangeCheckScale(int scale)
	{
		int maxScale = 0;
		double height = Screen.FromHandle(base.Handle).WorkingArea.Height;
		Graphics graphics = CreateGraphics();
		double[] lineHeights = new double[4] { 11.0, 16.0, 21.0, 27.0 };
		double dpiFactor = graphics.DpiY / 96.0;
		BarCheckItem[] scaleItems = new BarCheckItem[4] { scaleDefault, scaleMedium, scaleLarge, scaleExtraLarge };
		_log.Debug($"Working area height: {height}, {graphics.DpiY} DPI");
		// The levels are re-enabled first because an earlier check may have disabled them on a
		// smaller screen. scaleDefault is never disabled, and the loop stops at index 1, so
		// maxScale stays 0 when nothing larger fits.
		scaleLarge.Enabled = (scaleExtraLarge.Enabled = (scaleMedium.Enabled = true));
		for (int i = 3; i > 0; i--)
		{
			if (height / (lineHeights[i] * dpiFactor) >= 48.0)
			{
				maxScale = i;
				break;
			}
			scaleItems[i].Enabled = false;
		}
		return Math.Min(scale, maxScale);
	}

	private static List<nint> EnumerateProcessWindowHandles(int processId)
	{
		// Collects only visible top-level windows owned by the process's threads.
		// Process.GetProcessById throws if no process has that id.
		List<nint> handles = new List<nint>();
		foreach (ProcessThread thread in Process.GetProcessById(processId).Threads)
		{
			NativeMethods.EnumThreadWindows((uint)thread.Id, delegate(IntPtr hWnd, IntPtr lParam)
			{
				if (NativeMethods.IsWindowVisible(hWnd))
				{
					handles.Add(hWnd);
				}
				return true;
			}, IntPtr.Zero);
		}
		return handles;
	}

	/// <summary>
	/// Returns the second height minus the first. With heights of 300 and 500 the result is 200, so
	/// the taller window sorts first.
	/// </summary>
	private int SortByRect(nint value1, nint value2)
	{
		NativeMethods.RECT rect1 = default, rect2 = default;
		if (NativeMethods.GetWindowRect(value1, ref rect1) && NativeMethods.GetWindowRect(value2, ref rect2))
		{
			int height1 = rect1.Bottom - rect1.Top;
			return rect2.Bottom - rect2.Top - height1;
		}
		return 0;
	}

	private nint FindBatchWindow(List<nint> handles)
	{
		nint result = IntPtr.Zero;
		// A null or empty list, or no title containing "batch" in any letter case, gives
		// IntPtr.Zero. Otherwise the first match in list order is returned.
		if (handles == null || handles.Count == 0)
		{
			return result;
		}
		foreach (nint handle in handles)
		{
			StringBuilder stringBuilder = new StringBuilder(1024);
			if (NativeMethods.GetWindowText(handle, stringBuilder, stringBuilder.Capacity) > 0 && stringBuilder.ToString().ToLower().Contains("batch"))
			{
				return handle;
			}
		}
		return result;
	}

	/// <summary>
	/// The handle argument is used as a process id. Polling runs on the thread pool, up to four
	/// times one second apart. It stops at the first attempt that finds visible windows, and gives
	/// up silently after four seconds.
	/// </summary>
	private void SetProvideXFocus(nint handle)
	{
		Task.Run(async delegate
		{
			for (int i = 0; i < 4; i++)
			{
				await Task.Delay(1000);
				List<nint> windows = EnumerateProcessWindowHandles(((IntPtr)handle).ToInt32());
				if (windows.Count != 0)
				{
					// With several windows, the one whose title contains "batch" is preferred.
					// Otherwise the largest window is brought to the front.
					NativeMethods.AllowSetForegroundWindow(-1);
					if (windows.Count == 1)
					{
						NativeMethods.SetForegroundWindow(windows[0]);
					}
					else
					{
						nint batchWindow = FindBatchWindow(windows);
						if (batchWindow != IntPtr.Zero)
						{
							NativeMethods.SetForegroundWindow(batchWindow);
						}
						else
						{
							// SortByRect orders by height, tallest first, so after sorting the
							// first element is the tallest. A window whose rectangle cannot be
							// read compares equal to any other.
							windows.Sort(SortByRect);
							NativeMethods.SetForegroundWindow(windows[0]);
						}
					}
					break;
				}
			}
		});
	}

	private void SetApplicationScale(int scale)
	{
		// Values outside 0 to 3 are ignored. Valid values are clamped by RangeCheckScale and saved
		// to _state even when the layout does not change.
		if (scale < 0 || scale > 3)
		{
			return;
		}
		scale = RangeCheckScale(scale);
		_state.Scale = scale;
		if (scale == _scale)
		{
			return;
		}
		SuspendLayout();
		try
		{
			_scale = scale;
			if (scale == 0)
			{
				// Scale 0 restores the 8.25-point font, removes PVXFONTPOINT and sends 8 to the
				// external process. Only this branch adjusts the toolbar height itself.
				searchTasks.Font = (AppearanceObject.DefaultFont = new Font(AppearanceObject.DefaultFont.Name, 8.25f));
				NativeMethods.RemoveUserEnvValue("PVXFONTPOINT");
				AdjustToolBarModeHeight();
				if (_loaded)
				{
					CommandHandler.PostExternal(new IntPtr(CommandMessageParams.SetScaling), new IntPtr(8), false);
				}
			}
			else
			{
				// Scale 1 gives a 10-point font and PVXFONTPOINT 12, scale 2 gives 12 and 16, and
				// scale 3 gives 14 and 20. The external process is only notified once _loaded is
				// set.
				int fontSize = 8 + scale * 2;
				int pvxFontPoint = 8 + scale * 4;
				searchTasks.Font = (AppearanceObject.DefaultFont = new Font(AppearanceObject.DefaultFont.Name, fontSize));
				NativeMethods.SetUserEnvValue("PVXFONTPOINT", pvxFontPoint.ToString(CultureInfo.InvariantCulture));
				if (_loaded)
				{
					CommandHandler.PostExternal(new IntPtr(CommandMessageParams.SetScaling), new IntPtr(pvxFontPoint), false);
				}
			}
		}
		finally
		{
			ResumeLayout(true);
		}
	}

	private void OnScaleItemPopup(object sender, EventArgs e)
	{
		// The check items show the stored scale, which may be lower than the one last clicked
		// after clamping.
		scaleDefault.Down = _state.Scale == 0;
		scaleMedium.Down = _state.Scale == 1;
		scaleLarge.Down = _state.Scale == 2;
		scaleExtraLarge.Down = _state.Scale == 3;
	}

	private void OnMainActiveGroupChanged(object sender, NavBarGroupEventArgs e)
	{
		// The nav bar is hidden when it has no visible groups.
		navMain.Visible = navMain.Groups.GetVisibleGroupCount() > 0;
		HighlightActiveModule();
	}

	private void OnNavCustomDrawLink(object sender, CustomDrawNavBarElementEventArgs e)
	{
		if (!(e.ObjectInfo is NavLinkInfoArgs navLinkInfoArgs))
		{
			return;
		}
		if (navLinkInfoArgs.Link == nbgModules.SelectedLink)
		{
			// The selected module link is drawn underlined.
			e.Appearance.Font = new Font(e.Appearance.Font, FontStyle.Underline);
		}
	}

	private void OnHyperlinkClick(object sender, HyperlinkClickEventArgs e)
	{
		Clipboard.SetText(e.Link);
	}

	private void HighlightActiveModule()
	{
		// Link selection is only allowed in the modules group. The current module's link is found
		// by case-insensitive caption match against its Description and scrolled to the top.
		if (navMain.ActiveGroup != nbgModules)
		{
			navMain.LinkSelectionMode = LinkSelectionModeType.None;
			return;
		}
		navMain.LinkSelectionMode = LinkSelectionModeType.OneInControl;
		if (CurrentModule == null)
		{
			return;
		}
		NavBarItemLink link = nbgModules.ItemLinks.FirstOrDefault((NavBarItemLink l) => l.Caption.Equals(CurrentModule.Description, StringComparison.OrdinalIgnoreCase));
		if (link != null)
		{
			nbgModules.SelectedLink = link;
			nbgModules.TopVisibleLinkIndex = link.Index();
		}
	}

	private void AboutItemClick(object sender, ItemClickEventArgs e)
	{
		using AboutForm aboutForm = new AboutForm(this);
		// A nonzero _toolBarHeight centres the dialog on the screen rather than on the form.
		aboutForm.StartPosition = (_toolBarHeight != 0) ? FormStartPosition.CenterScreen : FormStartPosition.CenterParent;
		aboutForm.ShowDialog(this);
	}

	private void OnWebItemClick(object sender, ItemClickEventArgs e)
	{
		if (CommandHandler.NonSubscription)
		{
			OnNonSubscription();
			return;
		}
		using WebContentForm webContentForm = new WebContentForm(_userLinkElements);
		webContentForm.StartPosition = (_toolBarHeight != 0) ? FormStartPosition.CenterScreen : FormStartPosition.CenterParent;
		if (webContentForm.ShowDialog(this) != DialogResult.OK)
		{
			return;
		}
		// User links are replaced only on OK. LoadWebLinks sits in finally so the menu is rebuilt
		// even if copying the elements throws.
		try
		{
			_userLinkElements.Clear();
			_userLinkElements.AddRange(webContentForm.Elements);
		}
		finally
		{
			LoadWebLinks();
		}
	}

	private void OnScreenModeChanged(object sender, ScreenModeChangedEventArgs e)
	{
	}

	protected override void WndProc(ref Message m)
	{
		switch (m.Msg)
		{
		case 528:
			base.WndProc(ref m);
			HandleParentNotify(m);
			break;
		// This message goes straight to DefWndProc, bypassing the form's base handling.
		case 32:
			base.DefWndProc(ref m);
			break;
		case 274:
			base.WndProc(ref m);
			AdjustToolBarModeHeight();
			break;
		// While _toolBarHeight is nonzero, the minimum and maximum track heights are both set to
		// it, which locks the window's height.
		case 36:
			base.WndProc(ref m);
			if (_toolBarHeight != 0)
			{
				NativeMethods.MinMaxInfo minMaxInfo = (NativeMethods.MinMaxInfo)m.GetLParam(typeof(NativeMethods.MinMaxInfo));
				minMaxInfo.ptMinTrackSize.y = _toolBarHeight;
				minMaxInfo.ptMaxTrackSize.y = _toolBarHeight;
				Marshal.StructureToPtr(minMaxInfo, m.LParam, fDeleteOld: true);
			}
			break;
		case 132:
			base.WndProc(ref m);
			if (_toolBarHeight != 0)
			{
				// While _toolBarHeight is nonzero, hit-test results from 12 through 17 are
				// replaced with 0 after default processing.
				int hitTest = m.Result.ToInt32();
				if (hitTest >= 12 && hitTest <= 17)
				{
					m.Result = new IntPtr(0);
				}
			}
			break;
		// These three messages go only to their handlers and are never passed to base.WndProc.
		case 1024:
			HandleProvideX(ref m);
			break;
		case 1468:
			BieInstance.RemoveSharedTask(m.WParam.ToInt32());
			break;
		case 74:
			HandleCopyData(ref m);
			break;
		default:
			base.WndProc(ref m);
			break;
		}
	}

	protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
	{
		// F1 is consumed here and runs the same help task as the Help item.
		if (keyData == Keys.F1)
		{
			HelpItemClick(this, new ItemClickEventArgs(null, null));
			return true;
		}
		return base.ProcessCmdKey(ref msg, keyData);
	}
}
