/*
 * Supplements the runtime's assembly lookup. Once Initialize hooks AppDomain.AssemblyResolve, a
 * failed load is retried by looking for the requested simple name plus ".dll", first in the
 * directory of this assembly and then in each added probing path in the order added. Probing paths
 * are resolved to absolute directories when they are added, and the shared list and the init flag
 * are guarded by one lock.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using PackageTrack;

namespace System.Reflection
{
    public static class AssemblyResolver
    {
        #region Fields
        private static readonly List<string> _probingPaths = new List<string>();
        private static readonly object _lock = new object();
        /// <summary>
        /// Directory holding the assembly that contains this class; relative probing paths and the
        /// first lookup location start here.
        /// </summary>
        private static readonly string _baseResolvePath = Path.GetDirectoryName(
            Assembly.GetExecutingAssembly().Location);
        private static bool _initialized = false;

        #endregion

        #region Properties
        /// <summary>
        /// Returns a copy, so callers cannot change the list through it.
        /// </summary>
        public static string[] ProbingPaths
        {
            get
            {
                lock (_lock)
                {
                    return _probingPaths.ToArray();
                }
            }
        }
        public static bool Initialized
        {
            get
            {
                lock (_lock)
                {
                    return _initialized;
                }
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Resolves a relative path against _baseResolvePath one separator-split component at a
        /// time: a rooted path is returned as is, an empty one yields the base, a leading '.' is
        /// skipped, '..' moves up one level, and an empty component, a later '.', or invalid
        /// characters throw. For base X/bin, ../lib becomes X/lib if that directory exists.
        /// </summary>
        private static string GetFullPath(string folderPath)
        {
            if (Path.IsPathRooted(folderPath)) { return folderPath; }
            string basePath = _baseResolvePath;
            if (string.IsNullOrEmpty(folderPath)) { return basePath; }
            if (folderPath.EndsWith(Path.DirectorySeparatorChar.ToString()))
            {
                folderPath = folderPath.Substring(0, folderPath.Length - 1);
            }
            var components = folderPath.Split(Path.DirectorySeparatorChar);
            bool first = true;
            foreach (var component in components)
            {
                try
                {
                    if (string.IsNullOrEmpty(component)) { throw new DirectoryNotFoundException(); }
                    if (component.Equals("."))
                    {
                        if (!first) { throw new DirectoryNotFoundException(); }
                        continue;
                    }
                    if (component.Equals(".."))
                    {
                        basePath = Path.GetDirectoryName(basePath);
                        if (string.IsNullOrEmpty(basePath)) { throw new DirectoryNotFoundException(); }
                        continue;
                    }
                    if (component.IndexOfAny(Path.GetInvalidPathChars()) >= 0) { throw new DirectoryNotFoundException(); }

                    basePath = Path.Combine(basePath, component);
                }
                finally
                {
                    // Runs even after continue, so only the very first component may be '.'.
                    first = false;
                }
            }
            // Relative results must name an existing directory; rooted input returned earlier
            // without this check.
            if (!Directory.Exists(basePath)) { throw new DirectoryNotFoundException(); }
            return basePath;
        }
        /// <summary>
        /// Only the simple name is used, so the version and culture in the request play no part,
        /// and the first existing file wins.
        /// </summary>
        private static Assembly OnAssemblyResolve(object sender, ResolveEventArgs args)
        {
            var assemblyName = new AssemblyName(args.Name);
            string fileName = assemblyName.Name + ".dll";
            var paths = new List<string>() { _baseResolvePath };
            paths.AddRange(_probingPaths);
            foreach (string path in paths)
            {
                string filePath = Path.Combine(path, fileName);
                Trace.WriteLine($"Checking for assembly file : '{filePath}'");
                if (File.Exists(filePath))
                {
                    try
                    {
                        Trace.WriteLine($"Attempting to load assembly file : '{filePath}'");
                        return Assembly.LoadFile(filePath);
                    }
                    catch (Exception ex)
                    {
                        // A FileLoadException ends the search with null; any other load error
                        // moves on to the next path.
                        if (ex is FileLoadException) { return null; }
                    }
                }
            }
            return null;
        }
        #endregion

        #region Public Methods
        public static void AddProbingPath(string probingPath)
        {
            lock (_lock)
            {
                // Resolution runs first, so a path that cannot be resolved throws and nothing is
                // added; duplicates are not filtered out.
                _probingPaths.Add(GetFullPath(probingPath));
            }
        }
        public static void ClearProbingPaths()
        {
            lock (_lock)
            {
                _probingPaths.Clear();
            }
        }
        public static bool Initialize()
        {
            // Checked again under the lock so the handler is attached at most once; if attaching
            // throws, the flag stays false and a later call tries again.
            if (_initialized) { return true; }
            lock (_lock)
            {
                if (_initialized) { return true; }
                try
                {
                    AppDomain.CurrentDomain.AssemblyResolve += OnAssemblyResolve;
                    _initialized = true;
                }
                catch
                {
                    _initialized = false;
                }
                return _initialized;
            }
        }
        #endregion
    }
}
