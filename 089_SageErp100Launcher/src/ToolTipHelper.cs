/*
 * Builds the DevExpress SuperToolTip for a launcher element. The title is always the element's
 * Description, and the body text comes from the first matching check in a fixed order. Favorite
 * elements are split into the public root, personal folders, public folders, links and other
 * items. Non-favorites go through link, module, menu, location and tip-content checks, and the
 * body stays empty if none of them applies. Link bodies show the URL-decoded TaskCommand twice:
 * once as plain text and once inside an href tag labelled Copy Link.
 */
using DevExpress.Utils;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using System;
using System.Drawing;
using System.Net;

namespace Sage.Erp100.Launcher
{
	public static class ToolTipHelper
	{
		private const string PublicFavoriteDescription = "Contains shared folders and items that are available to all users.";
		private const string PersonalFolderDescription = "Personal folder located in Favorites.";
		private const string PublicFolderDescription = "Shared folder located in Public Favorites.";
		private const string ModuleDescription = " Module for Northwind 100";
		private const string LinkDescription = @"Link to address ";
		private const string MenuDescription = @" menu located in ";

		public static SuperToolTip CreateToolTip(ILauncherElement element)
		{
			// A null element is rejected up front, before any tooltip is built.
			if (element == null) throw new ArgumentNullException(nameof(element));

			SuperToolTip tip = new SuperToolTip();
			SuperToolTipSetupArgs args = new SuperToolTipSetupArgs();

			FavoriteElement fav = element as FavoriteElement;

			args.Title.Text = element.Description;
			args.Contents.Appearance.ForeColor = Color.Gray;
			if (fav != null)
			{
				if (fav.ElementType == ElementType.Favorite)
				{
					// The public-favorites root is recognised by an exact, case-sensitive Id;
					// other favorites count as personal when they have no parent.
					if (fav.Id.Equals(@"PublicFavorites"))
					{
						args.Contents.Text = PublicFavoriteDescription;
					}
					else if (fav.Parent == null)
					{
						args.Contents.Text = PersonalFolderDescription;
					}
					else
					{
						args.Contents.Text = PublicFolderDescription;
					}
				}
				else if (element.ElementType == ElementType.Link)
				{
					if (!string.IsNullOrEmpty(element.SubDescription))
					{
						// Example: SubDescription "Docs" and TaskCommand "a%20b" give "Docs", a
						// blank line, "Link to address a b", and then an href tag around "a b".
						args.Contents.Text = element.SubDescription +
							Environment.NewLine +
							Environment.NewLine +
							LinkDescription + WebUtility.UrlDecode(element.TaskCommand) +
							Environment.NewLine +
							@"<href=" + WebUtility.UrlDecode(element.TaskCommand) + @">Copy Link</href>";
					}
					else
					{
						args.Contents.Text = LinkDescription + WebUtility.UrlDecode(element.TaskCommand) +
						                     Environment.NewLine +
						                     @"<href=" + WebUtility.UrlDecode(element.TaskCommand) +
						                     @">Copy Link</href>";
					}
				}
				else
				{
					// Favorites of any other element type use TipContent, even when it is null.
					args.Contents.Text = fav.TipContent;
				}
			}
			else if (element.ElementType == ElementType.Link)
			{
				if (!string.IsNullOrEmpty(element.SubDescription))
				{
					args.Contents.Text = element.SubDescription +
						Environment.NewLine +
						Environment.NewLine +
						LinkDescription + WebUtility.UrlDecode(element.TaskCommand) +
						Environment.NewLine +
						@"<href=" + WebUtility.UrlDecode(element.TaskCommand) + @">Copy Link</href>";
				}
				else
				{
					args.Contents.Text = LinkDescription + WebUtility.UrlDecode(element.TaskCommand) +
					                     Environment.NewLine +
					                     @"<href=" + WebUtility.UrlDecode(element.TaskCommand) + @">Copy Link</href>";
				}
			}
			else if (element.ElementType == ElementType.Module)
			{
				// Example: Description "Payroll" gives "Payroll Module for Northwind 100."
				args.Contents.Text = element.Description + ModuleDescription + @".";
			}
			else if (element.ElementType == ElementType.Menu && element.Parent != null)
			{
				// Menus without a parent fall through to the Location and TipContent checks.
				// Example: "Reports" under "Payroll" gives "Reports menu located in Payroll."
				args.Contents.Text = element.Description + MenuDescription + element.Parent.Description + @".";
			}
			else if (!string.IsNullOrEmpty(element.Location))
			{
				// Location wins over TipContent when both are set.
				args.Contents.Text = element.Location;
			}
			else if (!string.IsNullOrEmpty(element.TipContent))
			{
				args.Contents.Text = element.TipContent;
			}

			tip.Setup(args);

			return tip;
		}
	}
}
