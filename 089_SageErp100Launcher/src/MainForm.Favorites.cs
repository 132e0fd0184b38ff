/*
 * Builds and persists the favorites navigation group of the main form. LoadFavorites resets the
 * shared state, applies any pending import file, puts a fixed "PublicFavorites" folder filled from
 * a shared server file ahead of the user's own favorites, and renders the top level into
 * nbgFavorites. LoadFavoriteFolder re-renders the group for one folder and records it in
 * _favoriteElement, which the caption logic and OnPublicFavoritesChanged read back. SaveFavorites
 * writes the user-defined entries to the local file and a per-user server copy, and
 * SavePublicFavorites writes the editable public entries to the shared file. _favoriteElements,
 * _favoriteElement and _publicFavoriteElement are the state these methods share.
 */
using DevExpress.XtraNavBar;
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using Sage.Erp100.Common;
using Sage.Erp100.Common.Interfaces;
using Sage.Erp100.DragDrop;
using Sage.Erp100.Launcher.Bie;
using Sage.Erp100.Launcher.Command;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Properties;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
namespace Sage.Erp100.Launcher
{
    public partial class MainForm : DevExpress.XtraBars.Ribbon.RibbonForm, Sage.Erp100.Common.Interfaces.ILauncher
    {
        /// <summary>
        /// Rebuilds nbgFavorites to show one folder, where null means the top level, inside a
        /// single BeginUpdate/EndUpdate pair so the bar redraws once.
        /// </summary>
        private void LoadFavoriteFolder(ILauncherElement element)
        {
            _log.Debug("LoadFavoriteFolder start.");
            try
            {
                navMain.BeginUpdate();
                // Detaches NavItemInvoke from every existing item before the links are cleared, so
                // discarded items no longer raise it.
                foreach (NavBarItemLink link in nbgFavorites.ItemLinks)
                    link.Item.LinkClicked -= NavItemInvoke;
                nbgFavorites.ItemLinks.Clear();
                // The caption branches read _favoriteElement before it is replaced further down,
                // so it still holds the folder being left. For example, moving from the public
                // root into "Reports" takes the third branch and gives "Public Favorites
                // [Reports]".
                if (element == null)
                    nbgFavorites.Caption = Settings.Default.FavoriteGroup;
                else if (element.Id.Equals("PublicFavorites"))
                    nbgFavorites.Caption = element.Description;
                else if (_favoriteElement != null && _favoriteElement.Id.Equals("PublicFavorites"))
                {
                    // Drops any nested copy of the public root from the opened subfolder, so the
                    // root is not listed inside its own child.
                    element.Children.RemoveAll(f => f.Id.Equals("PublicFavorites"));
                    nbgFavorites.Caption = $"{_favoriteElement.Description} [{element.Description}]";
                }
                else
                    nbgFavorites.Caption = $"{Settings.Default.FavoriteGroup} [{element.Description}]";

                // Every non-top-level folder gets a leading "up" item captioned with the parent's
                // name plus "...". Its Tag is the parent, or nbgFavorites itself when there is no
                // parent, and UpdateFavoriteState skips links tagged with nbgFavorites.
                if (element != null)
                {
                    var item = new NavBarItem
                    {
                        Caption = $"{((element.Parent == null) ? Settings.Default.FavoriteGroup : element.Parent.Description)}...",
                        SmallImageIndex = ImageUtils.SmallImageIndex("folderup"),
                        LargeImageIndex = ImageUtils.LargeImageIndex("folderup"),
                        Tag = (object)element.Parent ?? nbgFavorites,
                        CanDrag = false
                    };
                    item.LinkClicked += NavItemInvoke;
                    nbgFavorites.ItemLinks.Add(item);
                }
                // Hides any tooltip still shown, because the items it belonged to were just
                // removed.
                DevExpress.Utils.ToolTipController.DefaultController.HideHint();
                // Must run after the caption logic, which needs the previous folder, and before
                // GetFavoriteFolder, which is read for the new current folder.
                _favoriteElement = element;
                foreach (var elem in GetFavoriteFolder())
                {
                    elem.Enabled = true;
                    var item = elem.AttachUi(elem.ElementType == ElementType.Separator ? new NavBarSeparatorItemEx()
                                                                                       : new DevExpress.XtraNavBar.NavBarItem());
                    // Only at the top level does the public root's caption get the same "..."
                    // suffix that the up item uses.
                    if (_favoriteElement == null && elem.Id.Equals("PublicFavorites"))
                        item.Caption += "...";
                    if (elem.ElementType == ElementType.IdList)
                    {
                        // For shell items, the icon of the id list is cached by element Id,
                        // so it is extracted only the first time.
                        using (PidlObject pidl = new PidlObject(elem.TaskCommand))
                        {
                            elem.ImageId = elem.Id;
                            // A negative result means no image is cached under this Id yet. The
                            // shell image is then added under that Id and its index is used.
                            int cached = ImageUtils.GetCached(elem.Id, true);
                            item.SmallImageIndex = (cached < 0) ? ImageUtils.AddImage(pidl.Image, elem.Id, true) : cached;
                        }
                    }
                    var favoriteElement = elem as FavoriteElement;
                    // HTML pages always use the shared "html" image and overwrite whatever ImageId
                    // the element carried.
                    if (elem.ElementType == ElementType.HtmlPage)
                    {
                        elem.ImageId = "html";
                        item.SmallImageIndex = ImageUtils.SmallImageIndex(elem.ImageId);
                    }
                    // Only FavoriteElement instances get a supertip. Other element types in the
                    // folder are shown without one.
                    if (favoriteElement != null)
                        item.SuperTip = ToolTipHelper.CreateToolTip(favoriteElement);
                    item.LinkClicked += NavItemInvoke;
                    nbgFavorites.ItemLinks.Add(item);
                }
            }
            catch (Exception e)
            {
                // An exception ends the rendering part way and leaves the items added so far. The
                // finally block still calls EndUpdate.
                _log.Error("Exception raised during LoadFavoriteFolder.", e);
            }
            finally
            {
                navMain.EndUpdate();
                _log.Debug("LoadFavoriteFolder complete.");
            }
        }

        /// <summary>
        /// Copies the import file over both the local favorites file and the per-user server file,
        /// then deletes it. Each copy has its own try, so a failure on one target is logged and the
        /// other is still written. Resolving the server path may also create the server folder.
        /// </summary>
        private void ProcessImportFile(string importFile)
        {
            // A missing import file returns here without any copy or delete.
            if (!File.Exists(importFile))
                return;
            var localFavoriteFilePath = Path.Combine(PathingUtils.User, "favorites.json");
            var serverFavoriteFilePath = GetServerFavoriteFile();
            var favoriteFiles = new[] { localFavoriteFilePath, serverFavoriteFilePath };
            try
            {
                foreach (var favoriteFile in favoriteFiles)
                {
                    if (!string.IsNullOrEmpty(favoriteFile))
                    {
                        // Overwrite the existing favorites with the import file
                        try
                        {
                            File.Copy(importFile, favoriteFile, true);
                        }
                        catch (Exception ex)
                        {
                            _log.Error($"Exception raised during ProcessImportFile while writing to '{favoriteFile}'.", ex);
                        }
                    }
                }
            } 
            finally
            {
                // By deleting the import file, we're effectively marking it as 'processed'
                File.Delete(importFile);
            }
        }

        /// <summary>
        /// Chooses the favorites file to read. A pending favorites.import.json is applied first,
        /// then the server copy is preferred when it exists, then the local file, and otherwise
        /// null. For example, with ServerPath unset and a local favorites.json present, the local
        /// path is returned.
        /// </summary>
        private string GetFavoritesFile()
        {
            var importFile = Path.Combine(PathingUtils.User, "favorites.import.json");

            if (File.Exists(importFile))
            {
                ProcessImportFile(importFile);
            }

            var serverFile = GetServerFavoriteFile();

            if (!string.IsNullOrEmpty(serverFile) && File.Exists(serverFile))
            {
                return serverFile;
            }

            var fileName = Path.Combine(PathingUtils.User, "favorites.json");

            return File.Exists(fileName) ? fileName : null;
        }

        private string GetServerFavoriteFile()
        {
            if (string.IsNullOrEmpty(ServerPath) || !Directory.Exists(ServerPath))
            {
                return null;
            }

            string folderPath;

            try
            {
                string userName = NativeMethods.GetUserNameEx(NativeMethods.ExtendedNameFormat.SamCompatible);

                // The returned path is not checked for an existing file. GetFavoritesFile checks
                // that itself.
                folderPath = Path.Combine(ServerPath, Path.ChangeExtension("favorites.json", null), userName);

                if (!Directory.Exists(folderPath))
                {
                    Directory.CreateDirectory(folderPath);
                }
            }
            catch
            {
                return null;
            }

            return Path.Combine(folderPath, "favorites.json");
        }

        /// <summary>
        /// Creates the non-editable public root with a leading separator, fills it from the server,
        /// and appends it plus a trailing separator to _favoriteElements. LoadFavorites calls this
        /// before adding the user's own favorites, so the public folder comes first. All three have
        /// IsUserDefined false, so SaveFavorites leaves them out.
        /// </summary>
        private void AddPublicFolder()
        {
            var publicFolder = new FavoriteElement
            {
                Id = "PublicFavorites",
                Description = "Public Favorites",
                ElementType = ElementType.Folder,
                ImageId = "favorite",
                CanModify = false,
                IsUserDefined = false,
            };
            // Separators get a fresh GUID Id each, so no two share an Id in the Id comparisons
            // used elsewhere.
            publicFolder.Children.Add(new FavoriteElement
            {
                Id = Guid.NewGuid().ToString("N"),
                ElementType = ElementType.Separator,
                CanModify = false,
                IsUserDefined = false
            });
            // LoadPublicFavorites removes only CanModify children, so the separator added above,
            // with CanModify false, survives it.
            LoadPublicFavorites(publicFolder);
            // Only Folder children are linked back to the root. IsPublicFavoriteFolder relies on
            // this Parent link to recognise public subfolders.
            foreach (var child in publicFolder.Children)
            {
                if (child.ElementType == ElementType.Folder)
                {
                    child.Parent = publicFolder;
                }
            }
            _favoriteElements.Add(publicFolder);
            _favoriteElements.Add(new FavoriteElement
            {
                Id = Guid.NewGuid().ToString("N"),
                ElementType = ElementType.Separator,
                CanModify = false,
                IsUserDefined = false
            });
            _publicFavoriteElement = publicFolder;
        }

        /// <summary>
        /// Applies a new public favorites list on the UI thread. BeginInvoke queues the work, and
        /// EndInvoke makes the calling thread wait until it has finished.
        /// </summary>
        private void OnPublicFavoritesChanged(object sender, FavoritesEventArgs e)
        {
            if (_publicFavoriteElement == null)
            {
                return;
            }
            var result = BeginInvoke(new MethodInvoker(() =>
            {
                // Replaces only the editable, server-sourced children with the incoming items. The
                // fixed separator, with CanModify false, stays in place.
                _publicFavoriteElement.Children.RemoveAll(f => f.CanModify);
                _publicFavoriteElement.Children.AddRange(e.Items);
                foreach (var child in _publicFavoriteElement.Children)
                {
                    if (child.ElementType == ElementType.Folder)
                    {
                        child.Parent = _publicFavoriteElement;
                    }
                }
                // Re-renders only when the user is viewing the public root or one of its direct
                // subfolders. For a subfolder whose Id still exists, _favoriteElement is set to
                // the root first, so LoadFavoriteFolder builds a "Public Favorites [name]" caption
                // for the new instance. If the subfolder is gone, the view falls back to the root.
                if (IsPublicFavoriteFolder(_favoriteElement))
                {
                    if (_favoriteElement != _publicFavoriteElement)
                    {
                        if (_publicFavoriteElement.Children.Any(f => f.Id == _favoriteElement.Id))
                        {
                            var folder = _publicFavoriteElement.Children.FirstOrDefault(f => f.Id == _favoriteElement.Id);
                            _favoriteElement = _publicFavoriteElement;
                            LoadFavoriteFolder(folder);
                        }
                        else
                        {
                            _favoriteElement = null;
                            LoadFavoriteFolder(_publicFavoriteElement);
                        }
                    }
                    else
                    {
                        _favoriteElement = null;
                        LoadFavoriteFolder(_publicFavoriteElement);
                    }
                }
                // Called whether or not the view was reloaded above.
                MirrorFavorites(false);
            }));
            EndInvoke(result);
        }

        /// <summary>
        /// Replaces the editable children of element with the entries in
        /// ServerPath\favorites\public.favorites.json. If the server, file or content is missing or
        /// blank, the element is left with only its non-editable children. Deserialisation honours
        /// embedded type names, and ElementSerializer acts as the binder that maps them to types.
        /// Read or parse errors are logged after the old children have already been removed.
        /// </summary>
        private void LoadPublicFavorites(ILauncherElement element)
        {
            if (element == null)
                return;
            element.Children.RemoveAll(e => e.CanModify);
            if (string.IsNullOrEmpty(ServerPath) || !Directory.Exists(ServerPath))
                return;
            var folderPath = Path.Combine(ServerPath, Path.ChangeExtension("favorites.json", null));
            var fileName = Path.Combine(folderPath, "public.favorites.json");
            if (string.IsNullOrEmpty(fileName) || !File.Exists(fileName))
                return;
            try
            {
                var serializer = new ElementSerializer(typeof(FavoriteElement));
                var publicFavoritesJson = Sage.Erp100.Common.FileUtils.ReadRetry(fileName, 5, 100);
                if (string.IsNullOrWhiteSpace(publicFavoritesJson))
                    return;
                var publicFavorites = JsonConvert.DeserializeObject<List<FavoriteElement>>(publicFavoritesJson,
                                              new JsonSerializerSettings 
                                              { 
                                                  TypeNameHandling = TypeNameHandling.Auto, 
                                                  SerializationBinder = serializer 
                                              });
                element.Children.AddRange(publicFavorites);
            }
            catch (Exception e)
            {
                _log.Error($"Exception raised during LoadPublicFavorites while reading from '{fileName}'.", e);
            }
        }

        /// <summary>
        /// Full reload: clears all favorites state, rebuilds the public folder and then appends the
        /// user's saved favorites. GetFavoritesFile runs before the try block, so any pending
        /// import is applied first. Unlike LoadFavoriteFolder, no up item is added, and every
        /// element, not only FavoriteElement, gets a supertip.
        /// </summary>
        private void LoadFavorites()
        {
            var fileName = GetFavoritesFile();
            _log.Debug("LoadFavorites start.");
            _favoriteElements.Clear();
            _favoriteElement = null;
            _publicFavoriteElement = null;
            navMain.BeginUpdate();
            try
            {
                foreach (NavBarItemLink link in nbgFavorites.ItemLinks)
                    link.Item.LinkClicked -= NavItemInvoke;
                nbgFavorites.ItemLinks.Clear();
                AddPublicFolder();
                if (!string.IsNullOrEmpty(fileName) && File.Exists(fileName))
                {
                    using (var reader = new StreamReader(fileName))
                    {
                        var serializer = new ElementSerializer(typeof(FavoriteElement));
                        var favorites = JsonConvert.DeserializeObject<List<FavoriteElement>>(reader.ReadToEnd(),
                                              new JsonSerializerSettings { TypeNameHandling = TypeNameHandling.Auto, SerializationBinder = serializer });
                        // Entries from the file are marked user-defined because SaveFavorites
                        // discards everything else. Without this they would be lost on the next
                        // save.
                        foreach (var favorite in favorites)
                            favorite.IsUserDefined = true;
                        _favoriteElements.AddRange(favorites);
                    }
                }
                foreach (var elem in _favoriteElements)
                {
                    elem.Enabled = true;
                    var item = elem.AttachUi(elem.ElementType == ElementType.Separator ? new NavBarSeparatorItemEx()
                                                                                       : new DevExpress.XtraNavBar.NavBarItem());
                    if (elem.Id.Equals("PublicFavorites"))
                        item.Caption += "...";
                    if (elem.ElementType == ElementType.IdList)
                    {
                        using (PidlObject pidl = new PidlObject(elem.TaskCommand))
                        {
                            elem.ImageId = elem.Id;
                            int cached = ImageUtils.GetCached(elem.Id, true);
                            item.SmallImageIndex = (cached < 0) ? ImageUtils.AddImage(pidl.Image, elem.Id, true) : cached;
                        }
                    }
                    if (elem.ElementType == ElementType.HtmlPage)
                    {
                        elem.ImageId = "html";
                        item.SmallImageIndex = ImageUtils.SmallImageIndex(elem.ImageId);
                    }
                    item.SuperTip = ToolTipHelper.CreateToolTip(elem);
                    item.LinkClicked += NavItemInvoke;
                    nbgFavorites.ItemLinks.Add(item);
                }
            }
            catch (Exception e)
            {
                _log.Error("Exception raised during LoadFavorites.", e);
            }
            finally
            {
                navMain.EndUpdate();
                _log.Debug("LoadFavorites complete.");
            }
        }

        /// <summary>
        /// Overwrites PathingUtils.UserLinkFile with _userLinkElements serialised with embedded
        /// type names. It does nothing when CommandHandler.NonSubscription is set, and write errors
        /// are only logged.
        /// </summary>
        private void SaveUserLinks()
        {
            if (CommandHandler.NonSubscription)
            {
                return;
            }
            string fileName = PathingUtils.UserLinkFile;
            try
            {
                using (var writer = new StreamWriter(fileName, false))
                {
                    var serializer = new ElementSerializer(typeof(LinkElement));
                    var json = JsonConvert.SerializeObject(_userLinkElements,
                                                    new JsonSerializerSettings { 
                                                        TypeNameHandling = TypeNameHandling.Auto, 
                                                        SerializationBinder = serializer });
                    writer.Write(json);
                }
            }
            catch (Exception e)
            {
                _log.Error("Exception raised during SaveUserLinks.", e);
            }
        }

        /// <summary>
        /// Writes the editable public entries to the shared public.favorites.json under
        /// ServerPath\favorites. It returns silently when there is no public root, no reachable
        /// ServerPath, or the folder cannot be created.
        /// </summary>
        private void SavePublicFavorites()
        {
            if(!IsPublicFavoriteFolder(_publicFavoriteElement))
                return;
            if (string.IsNullOrEmpty(ServerPath) || !Directory.Exists(ServerPath))
                return;
            var folderPath = Path.Combine(ServerPath, Path.ChangeExtension("favorites.json", null));
            var fileName = Path.Combine(folderPath, "public.favorites.json");
            if (!Directory.Exists(folderPath))
            {
                try
                {
                    Directory.CreateDirectory(folderPath);
                }
                catch
                {
                    return;
                }
            }
            var serializer = new ElementSerializer(typeof(FavoriteElement));
            // Strips nested public-root entries from each child's own children before serialising.
            // This changes the in-memory tree, not only the saved output.
            foreach (var element in _publicFavoriteElement.Children)
            {
                element.Children.RemoveAll(f => IsPublicFavorite(f));
            }
            // Only CanModify entries are written. For children [separator, A, B] where A and B are
            // editable, the file gets [A, B] and the fixed separator is left out.
            var publicFavoritesJson = JsonConvert.SerializeObject(_publicFavoriteElement.Children.Where(f => f.CanModify),
                                          new JsonSerializerSettings { TypeNameHandling = TypeNameHandling.Auto, SerializationBinder = serializer });
            try
            {
                Sage.Erp100.Common.FileUtils.WriteRetry(fileName, publicFavoritesJson, 5, 100);
            }
            catch (Exception e)
            {
                _log.Error($"Exception raised during SavePublicFavorites while writing to '{fileName}'.", e);
            }
        }

        /// <summary>
        /// Overwrites recent.json in the user folder with _recentElements. Serialisation happens
        /// outside the try block, so only write errors are caught and logged.
        /// </summary>
        private void SaveRecent()
        {
            var fileName = Path.Combine(PathingUtils.User, "recent.json");
            var serializer = new ElementSerializer(typeof(FavoriteElement));
            var recentElements = JsonConvert.SerializeObject(_recentElements,
                                          new JsonSerializerSettings { TypeNameHandling = TypeNameHandling.Auto, SerializationBinder = serializer });
            try
            {
                using (var writer = new StreamWriter(fileName, false))
                {
                    writer.Write(recentElements);
                }
            }
            catch (Exception e)
            {
                _log.Error($"Exception raised during SaveRecent while writing to '{fileName}'.", e);
            }
        }

        /// <summary>
        /// Writes the same JSON to the local favorites file and, when GetServerFavoriteFile returns
        /// a path, to the server copy. Each write fails independently and is logged.
        /// </summary>
        private void SaveFavorites()
        {
            var localFavoriteFilePath = Path.Combine(PathingUtils.User, "favorites.json");
            var serverFavoriteFilePath = GetServerFavoriteFile();
            var favoriteFiles = new[] { localFavoriteFilePath, serverFavoriteFilePath };
            var serializer = new ElementSerializer(typeof(FavoriteElement));
            // Removes the public root and its separators from the live _favoriteElements list
            // itself, not just from the JSON.
            _favoriteElements.RemoveAll(f => !f.IsUserDefined);
            var favoritesJson = JsonConvert.SerializeObject(_favoriteElements,
                                          new JsonSerializerSettings { TypeNameHandling = TypeNameHandling.Auto, SerializationBinder = serializer });
            foreach (var favoriteFile in favoriteFiles)
            {
                if (!string.IsNullOrEmpty(favoriteFile))
                {
                    try
                    {
                        using (var writer = new StreamWriter(favoriteFile, false))
                        {
                            writer.Write(favoritesJson);
                        }
                    }
                    catch (Exception e)
                    {
                        _log.Error($"Exception raised during SaveFavorites while writing to '{favoriteFile}'.", e);
                    }
                }
            }
        }

        /// <summary>
        /// True only for the public root itself, matched by Id.
        /// </summary>
        private bool IsPublicFavorite(ILauncherElement element)
        {
            return element != null && element.Id.Equals("PublicFavorites");
        }

        /// <summary>
        /// True for the public root or an element whose direct parent is the root. Deeper levels
        /// are false: in root → Reports → Monthly, Monthly's parent is Reports, so it is false.
        /// </summary>
        private bool IsPublicFavoriteFolder(ILauncherElement element)
        {
            if (element == null)
            {
                return false;
            }
            if (element.Id.Equals("PublicFavorites"))
            {
                return true;
            }
            return element.Parent?.Id.Equals("PublicFavorites") ?? false;
        }

        /// <summary>
        /// Rebuilds the collection returned by GetFavoriteFolder in the current link order. The
        /// Clear and Add calls act on that collection object directly.
        /// </summary>
        private void UpdateFavoriteState()
        {
            var elements = GetFavoriteFolder();
            elements.Clear();
            foreach (NavBarItemLink link in nbgFavorites.ItemLinks)
            {
                // Skips links without an item or a Tag, and the up item tagged with nbgFavorites.
                if ((link.Item != null) && link.Item.Tag != null && !link.Item.Tag.Equals(nbgFavorites))
                    elements.Add(link.Element());
            }
        }
    }
}
