/*
 * Builds the launcher's menus, ribbon pages and navigation bar groups from launcher element lists.
 * LoadElements must run before the other loaders, because it fills the element lists they read. It
 * also fills the _taskImages map that LoadFileMenu reads to copy image ids from buttons to file
 * menu entries. Separator elements never become ribbon or menu items; they set a naturalSort flag
 * that puts a divider above the next item added or starts a new ribbon group. Every loader catches
 * and logs its own exceptions, leaving whatever UI was built up to the failure in place.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using DevExpress.LookAndFeel;
using DevExpress.XtraBars;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraBars.Ribbon.ViewInfo;
using DevExpress.XtraEditors;
using DevExpress.XtraNavBar;
using log4net;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.State;

namespace Sage.Erp100.Launcher
{
	public partial class MainForm : RibbonForm, ILauncher
	{
		/// <summary>
		/// Reads every element list, resolves link and help paths, records button images per
		/// command and applies the configured alphabetical sorting. When a step throws, the lists
		/// assigned before it keep their new contents and the later ones keep their old values; the
		/// exception is only logged.
		/// </summary>
		private void LoadElements()
		{
			_log.Debug("LoadElements start.");
			int timeStart = Environment.TickCount;
			try
			{
				_fileElements = FileElement.LoadElements(_log).ToList();
				_buttonElements = ButtonElement.LoadElements(_log).ToList();
				_linkElements = LinkElement.LoadElements(_log).ToList();
				// In non-subscription mode the user link file is not read; an empty list lets
				// LoadWebLinks run its user-link loop without a null check.
				_userLinkElements = (CommandHandler.NonSubscription)
					? new List<ILauncherElement>()
					: LinkElement.LoadElementsFrom(PathingUtils.UserLinkFile, _log).ToList();
				_moduleElements = ModuleElement.LoadElements(_log).ToList();
				_helpElements = HelpElement.LoadElements(_log).ToList();
				_recentElements = RecentElement.LoadElements(_log).ToList();

				// Paths are resolved once here, so the UI built later and the commands it invokes
				// see the resolved TaskCommand.
				foreach (var element in _linkElements)
				{
					element.TaskCommand = PathingUtils.ResolvePath(element.TaskCommand);
				}

				foreach (var element in _helpElements)
				{
					element.TaskCommand = PathingUtils.ResolvePath(element.TaskCommand);
				}

				// The Where filters run lazily during the loop, so the ContainsKey test sees
				// entries added by earlier iterations. For example, two buttons with the same
				// command add only the first one's ImageId.
				foreach (ILauncherElement element in _buttonElements
					.Where(element => !String.IsNullOrEmpty(element.ImageId))
					.Where(element => !_taskImages.ContainsKey(element.TaskCommand)))
				{
					_taskImages.Add(element.TaskCommand, element.ImageId);
				}

				// Non-subscription mode overrides all three sort settings on the shared state, so
				// elements keep the order they were loaded in.
				if (CommandHandler.NonSubscription)
				{
					_state.AlphaSortModules = false;
					_state.AlphaSortMenus = false;
					_state.AlphaSortTasks = false;
				}

				// Sorting works in place on three levels: the modules, each module's children, and
				// each child's own children.
				if (_state.AlphaSortModules)
				{
					_moduleElements.Sort(ElementSortOrder.ByDescription);
				}
				if (_state.AlphaSortMenus)
				{
					foreach (var module in _moduleElements)
					{
						module.Children.Sort(ElementSortOrder.ByDescription);
					}
				}
				if (_state.AlphaSortTasks)
				{
					foreach (var task in _moduleElements.SelectMany(module => module.Children))
					{
						task.Children.Sort(ElementSortOrder.ByDescription);
					}
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadElements.", ex);
			}
			finally
			{
				_log.Debug($"LoadElements complete ({Environment.TickCount - timeStart} ms).");
			}
		}

		/// <summary>
		/// Rebuilds the File popup menu from _fileElements, with top-level Menu elements becoming
		/// submenus. EndUpdate sits in finally so the menu is never left in update mode after an
		/// exception.
		/// </summary>
		private void LoadFileMenu()
		{
			const string strTip = "Located in File menu.";
			bool naturalSort = false;

			_log.Debug("LoadFileMenu start.");

			pmFile.BeginUpdate();
			try
			{
				// remove any existing elements and event handlers
				if (pmFile.ItemLinks.Count > 0)
				{
					// Handlers are detached before Clear so the discarded items no longer call
					// BarItemInvoke; links without an Item are skipped.
					foreach (BarItemLink link in pmFile.ItemLinks)
					{
						if (link.Item == null)
							continue;
						link.Item.ItemClick -= BarItemInvoke;
					}
					pmFile.ItemLinks.Clear();
				}

				foreach (var element in _fileElements)
				{
					// implicit sort separator
					if (element.ElementType == ElementType.Separator)
					{
						naturalSort = true;
						continue;
					}

					// The image recorded for a button with the same command is copied in before
					// the visibility test, so hidden elements receive it too.
					if (_taskImages.ContainsKey(element.TaskCommand))
					{
						element.ImageId = _taskImages[element.TaskCommand];
					}

					// A skipped hidden element leaves any pending naturalSort in place for the
					// next visible item.
					if (!element.Visible)
						continue;

					if (element.ElementType == ElementType.Menu)
					{
						element.TipContent = strTip;

						var subItem = element.AttachUi(new BarSubItem());
						pmFile.AddItem(subItem);
						subItem.SuperTip = ToolTipHelper.CreateToolTip(element);

						foreach (var inner in element.Children)
						{
							// implicit sort separator
							if (inner.ElementType == ElementType.Separator)
							{
								naturalSort = true;
								continue;
							}

							var innerItem = inner.AttachUi(new BarButtonItem());
							// Shell-object entries get their icon from the PidlObject; the image
							// is registered under the element's own Id, and ImageId is set to
							// match.
							if (inner.ElementType == ElementType.Pidl)
							{
								using (var pidl = new PidlObject(inner.TaskCommand))
								{
									inner.ImageId = inner.Id;
									innerItem.ImageIndex = ImageUtils.AddImage(pidl.Image, inner.Id, true);
								}
							}
							innerItem.SuperTip = ToolTipHelper.CreateToolTip(inner);
							innerItem.ItemClick += BarItemInvoke;
							// The divider goes above this link only when a separator came before
							// it; clearing the flag keeps the divider from repeating.
							subItem.ItemLinks.Add(innerItem).BeginGroup = naturalSort;
							naturalSort = false;
						}
					}
					else
					{
						element.TipContent = strTip;

						var item = element.AttachUi(new BarButtonItem());
						var link = pmFile.AddItem(item);
						if (element.ElementType == ElementType.Pidl)
						{
							using (var pidl = new PidlObject(element.TaskCommand))
							{
								element.ImageId = element.Id;
								item.ImageIndex = ImageUtils.AddImage(pidl.Image, element.Id, true);							
							}
						}
						item.SuperTip = ToolTipHelper.CreateToolTip(element);
						item.ItemClick += BarItemInvoke;
						link.BeginGroup = naturalSort;
						naturalSort = false;
					}
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadFileMenu.", ex);
			}
			finally
			{
				pmFile.EndUpdate();
			}

			_log.Debug("LoadFileMenu complete.");
		}

		/// <summary>
		/// Fills the Help ribbon page. Each Menu element becomes its own group, inserted at
		/// positions 1, 2, 3 and so on after the group at index 0. Every other element becomes a
		/// large button in the existing rpgHelp group.
		/// </summary>
		private void LoadHelpBar()
		{
			const string strTip = "Located in Help tab.";

			bool naturalSort = false;

			int groupOrder = 1;

			_log.Debug("LoadHelpBar start.");

			try
			{
				foreach (var element in _helpElements)
				{
					// implicit sort separator
					if (element.ElementType == ElementType.Separator)
					{
						naturalSort = true;
						continue;
					}

					if (element.ElementType == ElementType.Menu)
					{
						var rpGroup = new RibbonPageGroup(element.Description) { ShowCaptionButton = false };
						// A new group starts without a divider, so a separator that came just
						// before the menu is discarded.
						naturalSort = false;
						rpHelp.Groups.Insert(groupOrder++, rpGroup);

						foreach (var inner in element.Children)
						{
							// implicit sort separator
							if (inner.ElementType == ElementType.Separator)
							{
								naturalSort = true;
								continue;
							}

							var innerItem = inner.AttachUi(new BarButtonItem());
							innerItem.SuperTip = ToolTipHelper.CreateToolTip(inner);
							innerItem.RibbonStyle = RibbonItemStyles.Large;
							innerItem.ItemClick += BarItemInvoke;

							rpGroup.ItemLinks.Add(innerItem).BeginGroup = naturalSort;
							naturalSort = false;
						}
					}
					else
					{
						var item = element.AttachUi(new BarButtonItem());
						// Elements that carry their own Location keep their tip content; only
						// those without one get the Help tab tip.
						if (String.IsNullOrEmpty(element.Location))
						{
							element.TipContent = strTip;
						}
						item.SuperTip = ToolTipHelper.CreateToolTip(element);
						item.RibbonStyle = RibbonItemStyles.Large;
						item.ItemClick += BarItemInvoke;

						rpgHelp.ItemLinks.Add(item).BeginGroup = naturalSort;
						naturalSort = false;
					}
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadHelpBar.", ex);
			}
			finally
			{
				_log.Debug("LoadHelpBar complete.");
			}
		}

		/// <summary>
		/// Rebuilds the Home ribbon page. A new group opens for the first element and after each
		/// separator. For example, [A, Sep, B, C] gives one group holding A and a second holding B
		/// and C.
		/// </summary>
		private void LoadButtonBar()
		{
			const string strTip = "Located in Home tab.";

			int rpgItemIndex = -1;
			bool naturalSort = false;

			_log.Debug("LoadButtonBar start.");

			try
			{
				// remove any existing elements and event handlers
				foreach (RibbonPageGroup group in rpHome.Groups)
				{
					foreach (BarItemLink link in group.ItemLinks)
					{
						if (link.Item == null)
							continue;
						link.Item.ItemClick -= BarItemInvoke;
					}
				}
				rpHome.Groups.Clear();

				foreach (var element in _buttonElements)
				{
					// TipContent is set on every element, separators and hidden ones included,
					// before any check runs.
					element.TipContent = strTip;

					// implicit sort separator
					if (element.ElementType == ElementType.Separator)
					{
						naturalSort = true;
						continue;
					}

					// The group is created before the visibility check, so a run of hidden
					// elements can leave an empty group; the loop at the end hides such groups.
					if (rpgItemIndex < 0 | naturalSort)
					{
						naturalSort = false;
						rpgItemIndex = rpHome.Groups.Add(new RibbonPageGroup { ShowCaptionButton = false });
					}

					if (!element.Visible)
						continue;

					var rbItem = element.AttachUi(new BarButtonItem());

					if (element.ElementType == ElementType.Pidl)
					{
						using (var pidl = new PidlObject(element.TaskCommand))
						{
							// Shell images are loaded only when ImageId equals the element's Id,
							// registering a large image and a small one under that Id.
							if (element.ImageId.Equals(element.Id))
							{
								rbItem.LargeImageIndex = 
									ImageUtils.AddImage(pidl.LargeImage, element.Id, false);
								rbItem.ImageIndex = 
									ImageUtils.AddImage(pidl.Image, element.Id, true);
							}
						}
					}

					rbItem.SuperTip = ToolTipHelper.CreateToolTip(element);
					rbItem.RibbonStyle = RibbonItemStyles.Large;
					rbItem.ItemClick += BarItemInvoke;

					rpHome.Groups[rpgItemIndex].ItemLinks.Add(rbItem);
				}

				// A group left with no links, such as one after a separator followed only by
				// hidden elements, is hidden.
				foreach (RibbonPageGroup group in rpHome.Groups)
				{
					group.Visible = (group.ItemLinks.Count > 0);
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadButtonBar.", ex);
			}
			finally
			{
				_log.Debug("LoadButtonBar complete.");
			}
		}

		/// <summary>
		/// Each web link appears twice: as an item in the nbgWebLinks navigation group and as a
		/// large button on the Web Content ribbon page. After the regular links, a disabled "User
		/// Links" heading between two separators is added, followed by the user links as small
		/// buttons.
		/// </summary>
		private void LoadWebLinks()
		{
			_log.Debug("LoadWebLinks start.");

			// Suppresses repainting while the control updates
			navMain.BeginUpdate();
			try
			{
				// remove any existing elements and event handlers
				foreach (NavBarItemLink link in nbgWebLinks.ItemLinks)
				{
					link.Item.LinkClicked -= NavItemInvoke;
				}
				foreach (RibbonPageGroup group in rpWebContent.Groups)
				{
					// Sub-item links are skipped when detaching handlers; all links are still
					// cleared from the group.
					foreach (var link in group.ItemLinks.Cast<BarItemLink>().Where(link => !(link is BarSubItemLink)))
					{
						link.Item.ItemClick -= BarItemInvoke;
					}
					group.ItemLinks.Clear();
				}
				rpWebContent.Groups.Clear();
				nbgWebLinks.ItemLinks.Clear();

				int rpgItemIndex = -1;
				bool naturalSort = false;
				foreach (var element in _linkElements)
				{
					// implicit sort separator
					if (element.ElementType == ElementType.Separator)
					{
						// In the navigation group a separator is a real item, while on the ribbon
						// it only opens a new group.
						nbgWebLinks.ItemLinks.Add(new NavBarSeparatorItem());
						naturalSort = true;
						continue;
					}

					var item = element.AttachUi(new NavBarItem());
					item.SuperTip = ToolTipHelper.CreateToolTip(element);
					item.LinkClicked += NavItemInvoke;

					nbgWebLinks.ItemLinks.Add(item);
						
					// Ribbon groups are created lazily: one for the first link, then one after
					// each separator.
					if (rpgItemIndex < 0 | naturalSort)
					{
						naturalSort = false;
						rpgItemIndex = rpWebContent.Groups.Add(new RibbonPageGroup
						{
							ShowCaptionButton = false,
							AllowMinimize = false,
							AllowTextClipping = true
						});
					}

					var rbItem = element.AttachUi(new BarButtonItem());
					rbItem.RibbonStyle = RibbonItemStyles.Large;
					rbItem.ItemClick += BarItemInvoke;
					// The ribbon button reuses the navigation item's tooltip instead of building a
					// second one.
					rbItem.SuperTip = item.SuperTip;

					rpWebContent.Groups[rpgItemIndex].ItemLinks.Add(rbItem);
				}

				nbgWebLinks.ItemLinks.Add(new NavBarSeparatorItem());
				var ulItem = new NavBarItem
				{
					Caption = "User Links",
					Enabled = false
				};
				ulItem.LinkClicked += NavItemInvoke;
				nbgWebLinks.ItemLinks.Add(ulItem);
				// Setting the flag forces the first user link into a new ribbon group, separating
				// user links from regular ones even without a separator. If there were no regular
				// links, rpgItemIndex is still -1 and a group is created anyway.
				naturalSort = true;
				nbgWebLinks.ItemLinks.Add(new NavBarSeparatorItem());
				foreach (var element in _userLinkElements)
				{
					// implicit sort separator
					if (element.ElementType == ElementType.Separator)
					{
						nbgWebLinks.ItemLinks.Add(new NavBarSeparatorItem());
						naturalSort = true;
						continue;
					}

					var item = element.AttachUi(new NavBarItem());
					item.SuperTip = ToolTipHelper.CreateToolTip(element);
					item.LinkClicked += NavItemInvoke;

					nbgWebLinks.ItemLinks.Add(item);

					if (rpgItemIndex < 0 | naturalSort)
					{
						naturalSort = false;
						rpgItemIndex = rpWebContent.Groups.Add(new RibbonPageGroup
						{
							ShowCaptionButton = false,
							AllowMinimize = false,
							AllowTextClipping = true
						});
					}

					var rbItem = element.AttachUi(new BarButtonItem());
					// User links use small buttons with text, while regular links use large
					// buttons.
					rbItem.RibbonStyle = RibbonItemStyles.SmallWithText;
					rbItem.ItemClick += BarItemInvoke;
					rbItem.SuperTip = item.SuperTip;

					rpWebContent.Groups[rpgItemIndex].ItemLinks.Add(rbItem);
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadWebLinks.", ex);
			}
			finally
			{
				navMain.EndUpdate();
			}

			_log.Debug("LoadWebLinks complete.");
		}

		/// <summary>
		/// Rebuilds the module list and restores the selection by NaturalOrder, reading the element
		/// from the selected item's Tag before the links are cleared.
		/// </summary>
		private void LoadModuleMenu()
		{
			_log.Debug("LoadModuleMenu start");

			// Suppresses repainting while the control updates
			navMain.BeginUpdate();
			try
			{
				// With nothing selected, moduleId is 0, so a module whose NaturalOrder is 0, if
				// there is one, becomes selected after the rebuild.
				int moduleId = (nbgModules.SelectedLink == null)
					? 0
					: ((ILauncherElement)nbgModules.SelectedLink.Item.Tag).NaturalOrder;
				// remove any existing elements and event handlers
				foreach (NavBarItemLink link in nbgModules.ItemLinks)
				{
					link.Item.LinkClicked -= NavItemInvoke;
				}
				nbgModules.ItemLinks.Clear();

				foreach (var element in _moduleElements)
				{
					var item = element.AttachUi(new NavBarItem());
					item.LinkClicked += NavItemInvoke;
					item.SuperTip = ToolTipHelper.CreateToolTip(element);
					var link = nbgModules.ItemLinks.Add(item);
					if (element.NaturalOrder == moduleId)
					{
						// select link after add to prevent event firing
						nbgModules.SelectedLink = link;
					}
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadModuleMenu.", ex);
			}
			finally
			{
				navMain.EndUpdate();
			}

			_log.Debug("LoadModuleMenu complete");
		}

		/// <summary>
		/// Trims the recent list to _state.RecentItems and shows each entry in the recent
		/// navigation group and as a button on the Recent ribbon page. For example, 12 entries with
		/// a limit of 10 gives a diff of 2, and RemoveRange(10, 2) drops the last two. The trim
		/// changes the shared list itself, so the dropped entries are gone for later calls too.
		/// </summary>
		private void LoadRecent()
		{
			_log.Debug("LoadRecent start.");
			if (_recentElements.Count > _state.RecentItems)
			{
				// drop items beyond the configured number of recent items
				int diff = _recentElements.Count - _state.RecentItems;
				_recentElements.RemoveRange(_state.RecentItems, diff);
			}

			// Suppresses repainting while the control updates
			navMain.BeginUpdate();
			try
			{
				// remove any existing elements and event handlers
				foreach (NavBarItemLink link in nbgRecent.ItemLinks)
				{
					link.Item.LinkClicked -= NavItemInvoke;
				}
				foreach (RibbonPageGroup group in rpRecent.Groups)
				{
					foreach (var link in group.ItemLinks.Cast<BarItemLink>().Where(link => !(link is BarSubItemLink)))
					{
						link.Item.ItemClick -= BarItemInvoke;
					}
					group.ItemLinks.Clear();
				}
				rpRecent.Groups.Clear();
				nbgRecent.ItemLinks.Clear();

				// A single group at index 0 receives every recent button.
				rpRecent.Groups.Add(new RibbonPageGroup
				{
					ShowCaptionButton = false,
					AllowMinimize = false,
					AllowTextClipping = true
				});

				foreach (var element in _recentElements)
				{
					var item = element.AttachUi(new NavBarItem());
					item.SuperTip = ToolTipHelper.CreateToolTip(element);
					item.LinkClicked += NavItemInvoke;

					if (element.ElementType == ElementType.Pidl)
					{
						using (var pidl = new PidlObject(element.TaskCommand))
						{
							element.ImageId = element.Id;
							// A negative index means no cached image exists, and only then is the
							// shell image read and added; otherwise the cached index is reused.
							int index = ImageUtils.GetCached(element.Id, true);
							// reuse the cached image if present
							item.SmallImageIndex = (index < 0)
								? ImageUtils.AddImage(pidl.Image, element.Id, true)
								: index;
						}
					}
					nbgRecent.ItemLinks.Add(item);

					var rbItem = element.AttachUi(new BarButtonItem());
					rbItem.RibbonStyle = RibbonItemStyles.SmallWithText;
					rbItem.ItemClick += BarItemInvoke;
					rbItem.SuperTip = item.SuperTip;

					rpRecent.Groups[0].ItemLinks.Add(rbItem);
				}
			}
			catch (Exception ex)
			{
				_log.Error("Exception raised during LoadRecent.", ex);
			}
			finally
			{
				navMain.EndUpdate();
			}

			_log.Debug("LoadRecent complete.");
		}
	}
}
