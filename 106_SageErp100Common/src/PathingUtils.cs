using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Define some of our paths used.
    /// </summary>
    public static class PathingUtils
    {
        //
        // Private data.
        //

        private static string _serverPath = Path.GetDirectoryName(GetBasePath());
        /// <summary>
        /// This is the parent of the base path; for an exe that is the folder above the one holding
        /// the exe.
        /// </summary>
        private static string _mas90Path = Path.GetDirectoryName(GetBasePath());

        /// <summary>
        /// Determine our application base path, typically the executable path or base directory (debug).
        /// </summary>
        /// <returns>
        /// The path that is the base directory for the application.
        /// </returns>
        static string GetBasePath()
        {
            var path = Assembly.GetExecutingAssembly().Location;

            // For an exe or a dll host the folder holding the file is returned.
            if (!Path.GetExtension(path).ToLower().Contains(".dll")) return Path.GetDirectoryName(path);

            return Path.GetDirectoryName(path);
        }

        /// <summary>
        /// Resolve a rooted path into a local path if need be.
        ///     This tries to convert to a valid disk-based path.
        /// </summary>
        /// <param name="address">
        /// A rooted path (UNC, isolated, file based url).
        /// </param>
        /// <returns></returns>
        public static string ResolveLocalAddress(string address)
        {
            // Relative strings pass this check but make new Uri(address) throw inside the try
            // below.
            if (!Uri.IsWellFormedUriString(address, UriKind.RelativeOrAbsolute)) return address;

            try
            {
                var uri = new Uri(address);
                if (!string.Equals(uri.Scheme, "file", StringComparison.OrdinalIgnoreCase)) return address;
                return uri.LocalPath;
            }
            catch
            {
                return address;
            }
        }

        /// <summary>
        /// Resolves the macro paths.  A path is case insensitive and there are specific directories known if they 
        /// exist.  This replaces a non-fully qualified VFP-based path as it comes from (mastr.dbf->modpath). 
        /// If the path holds no macro then the original string is returned.
        /// </summary>
        /// <param name="path">
        /// The path to parse - it can be null (or not a path) and then it will be returned as given.
        /// </param>
        /// <returns></returns>
        public static string ResolvePath(string path)
        {
            if (string.IsNullOrEmpty(path)) return path;
            if (path.IndexOf("{$") < 0) return path;

            var dictionary = GetMacroPaths();

            foreach (var kvp in dictionary)
            {
                // Matching ignores case. Only the first macro found in dictionary order is
                // replaced, so a path holding two macros keeps the second one unexpanded.
                var index = path.IndexOf(kvp.Key, StringComparison.OrdinalIgnoreCase);

                if (index < 0) continue;

                path = path.Remove(index, kvp.Key.Length);
                path = path.Insert(index, kvp.Value);
                break;
            }

            return path;
        }

        /// <summary>
        /// Get the currently defined macro paths.
        /// </summary>
        /// <returns></returns>
        public static Dictionary<string, string> GetMacroPaths()
        {
            // A new dictionary is built on each call, so it reflects the current Server and Mas90
            // settings. Reading User creates its folder as a side effect.
            return new Dictionary<string, string>
            {
                { PathMacros.Server, Server },
                { PathMacros.Mas90, Mas90 },
                { PathMacros.Launcher, Launcher },
                { PathMacros.Home, Home },
                { PathMacros.System, System },
                { PathMacros.Html, Html },
                { PathMacros.User, User }
            };
        }

        /// <summary>
        /// Ensure the path is given as a file url.
        /// </summary>
        /// <param name="path">
        /// The path to use.
        /// </param>
        /// <returns>
        /// The path parsed.
        /// </returns>
        public static string UrlFromPath(string path)
        {
            if (string.IsNullOrWhiteSpace(path)) return path;

            // Drive-based path being used as a url. (c:\abc.dll)
            if (IsDriveBased(path)) return string.Format("file:///{0}", path.Replace('\\', '/'));

            // UNC based path being used as a url. (\\server\\path)
            if (IsUncBased(path)) return string.Format("file:{0}", path.Replace('\\', '/'));
            return path;
        }

        /// <summary>
        /// Determines if a given name is a possible "unc-based" path.
        /// </summary>
        /// <param name="url">The path name.</param>
        /// <returns>Returns true if the name is a unc-based path.</returns>
        public static bool IsUncBased(string url)
        {
            if (string.IsNullOrEmpty(url)) return false;
            if (url.Length < 3) return false;

            return url.StartsWith(@"\\");
        }

        /// <summary>
        /// Determines if a given name is a possible "isolated" path.
        /// </summary>
        /// <param name="url">The path name.</param>
        /// <returns>Returns true if the name is a isolated path.</returns>
        /// <remarks>
        /// So you can support browsers like firefox and chrome in "file-mode" we have to provide paths in
        /// this format.
        /// </remarks>
        public static bool IsDriveBased(string url)
        {
            if (string.IsNullOrEmpty(url)) return false;
            if (url.Length < 3) return false;

            if (url.StartsWith("//")) return true;
            return Char.IsLetter(url[0]) && url[1] == ':' && url[2] == '\\';
        }

        /// <summary>
        /// Is this a rooted path or url?
        /// </summary>
        /// <param name="pathOrUrl">
        /// The name to evaluate.
        /// </param>
        /// <returns>
        /// True if the given url / path is considered rooted (believe this is a full path
        /// or file-based url).
        /// </returns>
        public static bool IsRooted(string pathOrUrl)
        {
            if (string.IsNullOrWhiteSpace(pathOrUrl)) return false;

            // URL-based file path or rooted file path.
            return pathOrUrl.StartsWith("file://", StringComparison.OrdinalIgnoreCase) ||
                   pathOrUrl.StartsWith(@"\") ||
                    Path.IsPathRooted(pathOrUrl);
        }

        /// <summary>
        /// Gets the personal application data folder for Sage 100.
        /// </summary>
        public static string User
        {
            get
            {
                var result = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Sage 100");

                // Reading this property creates the folder if it is absent.
                if (!Directory.Exists(result)) Directory.CreateDirectory(result);

                return result;
            }
        }

        /// <summary>
        /// Gets the Mas90 data directory.
        /// </summary>
        public static string Mas90
        {
            get { return _mas90Path; }
            set { _mas90Path = value; }
        }

        /// <summary>
        /// Gets the Home program folder.
        /// </summary>
        public static string Home
        {
            get { return Path.Combine(Mas90, "Home"); }
        }

        /// <summary>
        /// Gets the system folder for Mas90 (MAS_SYSTEM) folder.
        /// </summary>
        public static string System
        {
            get { return Path.Combine(Mas90, "MAS_SYSTEM"); }
        }

        /// <summary>
        /// Gets the html folder for offline help system.
        /// </summary>
        public static string Html
        {
            get { return Path.Combine(GetBasePath(), "Html"); }
        }

        /// <summary>
        /// Gets the server path.
        /// </summary>
        public static string Server
        {
            get { return _serverPath; }
            set { _serverPath = value; }
        }

        /// <summary>
        /// Gets the launcher path.
        /// </summary>
        public static string Launcher
        {
            get { return GetBasePath(); }
        }

        /// <summary>
        /// Gets the Program Files (x86) or legacy (x86) folder for host operating.
        /// </summary>
        public static string ProgramFilesX86
        {
            // On a 64-bit process ProgramFiles(x86) is read; otherwise ProgramFiles is used.
            get { return Environment.GetEnvironmentVariable(IntPtr.Size == 8 ? "ProgramFiles(x86)" : "ProgramFiles"); }
        }

        /// <summary>
        /// Gets the user-defined toolbar file.
        /// </summary>
        public static string Toolbar
        {
            get { return Path.Combine(User, "toolbar.xml"); }
        }

        /// <summary>
        /// Gets the user-defined link file.
        /// </summary>
        public static string UserLinkFile
        {
            get { return Path.Combine(User, "mnulnk.json"); }
        }

        /// <summary>
        /// Gets the images folder.
        /// </summary>
        public static string Images
        {
            get { return Path.Combine(GetBasePath(), "images"); }
        }

        /// <summary>
        /// Gets the small images folder.
        /// </summary>
        public static string ImagesSmall
        {
            // The result changes whenever ImageUtils.ImageSet changes.
            get { return Path.Combine(GetBasePath(), string.Format(@"images\{0}\16x16", ImageUtils.ImageSet)); }
        }

        /// <summary>
        /// Gets the large images folder.
        /// </summary>
        public static string ImagesLarge
        {
            get { return Path.Combine(GetBasePath(), string.Format(@"images\{0}\32x32", ImageUtils.ImageSet)); }
        }

        /// <summary>
        /// Gets the desktop icons folder.
        /// </summary>
        public static string Icons
        {
            get { return Path.Combine(GetBasePath(), @"images\icons"); }
        }
    }
}
