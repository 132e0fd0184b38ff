using DevExpress.Utils;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Useful image utility routines.
    /// </summary>
    public static class ImageUtils
    {
        //
        // Private data.
        //

        private const int NullIndex = -1;

        /// <summary>
        /// Skin names map to image set folder names; any skin not listed falls back to DefaultSet.
        /// </summary>
        private static readonly Dictionary<string, string> _skinImageSet = new Dictionary<string, string>
        {
            { "Sage 2016", "Green" }
        };

        //
        // Cache the images and indexes.
        //

        private static readonly Dictionary<string, int> _smallImages = new Dictionary<string, int>();
        private static readonly Dictionary<string, int> _largeImages = new Dictionary<string, int>();

        private static ImageCollection _smallImageCollection;
        private static ImageCollection _largeImageCollection;

        //
        // Public constants.
        //

        /// <summary>
        /// Application image names.
        /// </summary>
        public const string BackImage = "back";
        public const string ForwardImage = "forward";
        public const string CloseTabImage = "closetab";
        public const string RefreshImage = "refresh";
        public const string OpenWindowImage = "openwindow";
        public const string HelpTaskImage = "helptask";
        public const string LinkImage = "html";
        public const string LinksImage = "web";
        public const string ModuleImage = "module";
        public const string ModulesImage = "modules";
        public const string FavoritesImage = "favorites";
        public const string FavoriteImage = "favorite";
        public const string SeparatorImage = "separator";
        public const string FolderUpImage = "folderup";
        public const string FolderImage = "folder";
        public const string MenuImage = "folder";
        public const string ToolbarImage = "toolbar";
        public const string InfoImage = "info";
        public const string FontImage = "font";
        public const string NavPaneImage = "navpane";
        public const string RecentImage = "recent";
        public const string StatusBarImage = "statusbar";
        public const string SortImage = "sort";
        public const string CompanyImage = "chngco";
        public const string HelpImage = "help";
        public const string ExplorerImage = "x";
        public const string DefaultExtension = "png";
        public const string DefaultSet = "Blue";

        /// <summary>
        /// Force the image set to be reloaded.
        /// </summary>
        /// <param name="collection">
        /// The image collection.
        /// </param>
        /// <param name="cache">
        /// The cache of loaded images.
        /// </param>
        /// <param name="pathLocate">
        /// The path to search.
        /// </param>
        private static void ReloadImageSet(ImageCollection collection, Dictionary<string, int> cache, string pathLocate)
        {
            if (collection == null) return;
            if (cache == null) return;
            if (string.IsNullOrEmpty(pathLocate)) return;

            // Iterates over a copy so entries can be removed from the cache while looping.
            foreach (var item in cache.ToList())
            {
                var imagePath = Path.Combine(pathLocate, Path.ChangeExtension(item.Key, DefaultExtension));

                // Images missing from the new set keep the bitmap from the previous set at the
                // same index.
                if (!File.Exists(imagePath)) continue;

                try
                {
                    using (var image = Image.FromFile(imagePath))
                    {
                        // The image is cloned before the source is disposed, because
                        // Image.FromFile keeps the file locked until disposal.
                        collection.Images[item.Value] = image.Clone() as Image;
                    }
                }
                catch (Exception)
                {
                    // Only the cache entry is dropped, and the old bitmap stays in the collection.
                    // A later lookup will Add the image again under a new index.
                    cache.Remove(item.Key);
                }
            }
        }

        /// <summary>
        /// Add an image to the image list and return the index into the list.  
        ///     If the image is not found on the path - or the path is not valid -
        ///     an error -1 invalid index is returned.
        /// </summary>
        /// <param name="collection">
        /// The images collection to load and/or use.
        /// </param>
        /// <param name="cache">
        /// The collection of identifiers to image indexes.
        /// </param>
        /// <param name="pathLocate">
        /// The path to use for images.
        /// </param>
        /// <param name="id">
        /// The identifier to search for.
        /// </param>
        /// <returns></returns>
        private static int GetImageIndex(ImageCollection collection, Dictionary<string, int> cache, string pathLocate, string id)
        {
            if (collection == null) throw new ArgumentNullException("collection");
            if (cache == null) throw new ArgumentNullException("cache");

            // Keys are the lower-cased file name with no extension, so "Back.ico" and "back" share
            // one entry.
            var key = Path.GetFileNameWithoutExtension((id ?? string.Empty)).ToLower();

            if (string.IsNullOrEmpty(key)) return NullIndex;

            // Cached failures are stored as -1 and returned here too, so a bad file is not read
            // again.
            if (cache.ContainsKey(key)) return cache[key];

            if (string.IsNullOrEmpty(pathLocate)) return NullIndex;

            var imagePath = Path.Combine(pathLocate, Path.ChangeExtension(key, DefaultExtension));

            if (!File.Exists(imagePath)) return NullIndex;

            try
            {
                using (var image = Image.FromFile(imagePath))
                {
                    cache[key] = collection.Images.Add(image.Clone() as Image, key);
                }
            }
            catch (Exception)
            {
                // The failure is remembered so later calls return -1 without touching the disk.
                cache[key] = NullIndex;
            }

            return cache.ContainsKey(key) ? cache[key] : NullIndex;
        }

        //
        // Public properties.
        //

        /// <summary>
        /// Gets or sets the image collection to use for small images.
        /// </summary>
        public static ImageCollection SmallImages
        {
            get { return _smallImageCollection; }
            set
            {
                _smallImageCollection = value;
                // Rebuilds the name-to-index map from the collection's existing keys. A null value
                // throws inside the loop below.
                _smallImages.Clear();

                for (var i = 0; i < _smallImageCollection.Images.Count; i++)
                {
                    _smallImages[_smallImageCollection.Images.Keys[i]] = i;
                }
            }
        }

        /// <summary>
        /// Gets or sets the image collection to use for large images.
        /// </summary>
        public static ImageCollection LargeImages
        {
            get { return _largeImageCollection; }
            set
            {
                _largeImageCollection = value;
                _largeImages.Clear();

                for (var i = 0; i < _largeImageCollection.Images.Count; i++)
                {
                    _largeImages[_largeImageCollection.Images.Keys[i]] = i;
                }
            }
        }

        /// <summary>
        /// Get an image from the standard image list.
        /// </summary>
        /// <param name="index">
        /// The image index to use.
        /// </param>
        /// <param name="smallImage">
        /// True to get the small image - false for the 32x32 image.
        /// </param>
        /// <returns>
        /// The standard image (32x32 for small-32x32) and null on error.
        /// </returns>
        public static Image GetImage(int index, bool smallImage)
        {
            // Bounds are always checked against the small collection, even when a large image is
            // requested, so both collections must stay the same length.
            if ((index < 0) || (index >= _smallImageCollection.Images.Count)) return null;

            return smallImage ? _smallImageCollection.Images[index] : _largeImageCollection.Images[index];
        }

        /// <summary>
        /// Get a cached image (from the known collection).
        /// </summary>
        /// <param name="imageName">
        /// The image name.
        /// </param>
        /// <param name="small">
        /// True to search the small image list - false for large.
        /// </param>
        /// <returns>
        /// The index of the image or -1 if not found.
        /// </returns>
        public static int GetCached(string imageName, bool small)
        {
            if (string.IsNullOrEmpty(imageName)) throw new ArgumentNullException("imageName");

            var dictionary = small ? _smallImages : _largeImages;
            var collection = small ? _smallImageCollection : _largeImageCollection;
            var image = imageName.ToLower();

            if (collection == null) return NullIndex;
            // Unlike SmallImageIndex, this never loads from disk; it only looks up names that are
            // already cached.
            if (!dictionary.ContainsKey(image)) return NullIndex;

            return dictionary[image];
        }

        /// <summary>
        /// Add an image by name to the know collection and cache.
        /// </summary>
        /// <param name="image">
        /// The image to add.
        /// </param>
        /// <param name="imageName">
        /// The image name to give it.
        /// </param>
        /// <param name="small">
        /// True to add to the small image list - false for large.
        /// </param>
        /// <returns>
        /// The index of the image or -1 on not added.
        /// </returns>
        public static int AddImage(Image image, string imageName, bool small)
        {
            if (image == null) throw new ArgumentNullException("image");
            if (string.IsNullOrEmpty(imageName)) throw new ArgumentNullException("imageName");

            var dictionary = small ? _smallImages : _largeImages;
            var collection = small ? _smallImageCollection : _largeImageCollection;
            var item = imageName.ToLower();

            if (collection == null) return NullIndex;
            // An existing name keeps its first image, and the new image is ignored.
            if (dictionary.ContainsKey(item)) return dictionary[item];

            try
            {
                dictionary[item] = collection.Images.Add(image.Clone() as Image, item);
            }
            catch (Exception)
            {
                dictionary[item] = NullIndex;
            }

            return dictionary.ContainsKey(item) ? dictionary[item] : NullIndex;
        }

        /// <summary>
        /// Find a small image index by identifier.
        /// </summary>
        /// <param name="id">
        /// The identifier to search on (the image name).
        /// </param>
        /// <returns></returns>
        public static int SmallImageIndex(string id)
        {
            return GetImageIndex(_smallImageCollection, _smallImages, PathingUtils.ImagesSmall, id);
        }

        /// <summary>
        /// Find a large image index by identifier.
        /// </summary>
        /// <param name="id">
        /// The identifier to search on (the image name).
        /// </param>
        /// <returns></returns>
        public static int LargeImageIndex(string id)
        {
            return GetImageIndex(_largeImageCollection, _largeImages, PathingUtils.ImagesLarge, id);
        }

        /// <summary>
        /// Get the image set name for a given skin.
        /// </summary>
        /// <param name="skinName">
        /// The skin name.
        /// </param>
        /// <returns>
        /// The image set name.
        /// </returns>
        public static string ImageSetForSkin(string skinName)
        {
            return _skinImageSet.ContainsKey(skinName) ? _skinImageSet[skinName] : DefaultSet;
        }

        /// <summary>
        /// This must match DefaultSet, because the image folders below are built from this value.
        /// </summary>
        private static string _imageSet = DefaultSet;

        public static string ImageSet
        {
            get { return _imageSet; }
            set
            {
                _imageSet = value;
                // The field is set first, since the ImagesLarge and ImagesSmall paths read
                // ImageSet.
                ReloadImageSet(_largeImageCollection, _largeImages, PathingUtils.ImagesLarge);
                ReloadImageSet(_smallImageCollection, _smallImages, PathingUtils.ImagesSmall);
            }
        }
    }
}
