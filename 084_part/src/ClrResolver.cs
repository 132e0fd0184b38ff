using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;

/// <summary>
/// This class is the default custom CLR runtime control assembly
/// resolve handler.
/// </summary>
internal partial class ClrResolver
{
    /// <summary>Adds a probe for pathsTo the valid paths.</summary>
    /// <param name="path">Full pathname of the file.</param>
    
    private static void
    AddProbePath(
        string path
        )
    {
        if (!String.IsNullOrEmpty(path))
        {
            // Paths are stored in lower case so that case-only duplicates on Windows are not added
            // twice.
            path = path.ToLower();
            if (!m_ProbePaths.Contains(path))
                m_ProbePaths.Add(path);
        }
    }

    /// <summary>Adds a cached.</summary>
    /// <param name="assemblyName">Name of the assembly.</param>
    /// <param name="assembly">The assembly.</param>
    
    private static void
    AddCached(
        string assemblyName,
        Assembly assembly
        )
    {
        // The first assembly cached for a given name, ignoring case, is kept.
        if (!m_Cached.ContainsKey(assemblyName.ToLower()))
            m_Cached.Add(assemblyName.ToLower(), assembly);
    }

    /// <summary>Decode name.</summary>
    /// <param name="assemblyName">Name of the assembly.</param>
    /// <returns>An array of string.</returns>
    
    private static string[]
    DecodeName(
        string assemblyName
        )
    {
        string[] tokens = assemblyName.Split(new char[] {','},
            StringSplitOptions.RemoveEmptyEntries);
        if (tokens.Length == 0)
            return tokens;
        // Only the simple name is normalised; version, culture and key tokens stay as they are.
        tokens[0] = tokens[0].Trim().ToLower();
        return tokens;
    }

    /// <summary>Wires the assembly resolve handler.</summary>
    
    private static void 
    WireHandler()
    {
        if (!m_Wired)
        {
            try
            {
                // m_Wired is set in finally, so even a failure while setting up probe paths never
                // subscribes the handler twice.
                AppDomain.CurrentDomain.AssemblyResolve += ResolveHandler;
                // Probe paths that already exist take the place of the base-path defaults.
                if (m_ProbePaths.Count > 0)
                    return;
                string path = GetBasePath();
                if (path == null)
                    return;
                m_ProbePaths.Add(path.ToLower());
                string pathFX = Path.Combine(
                    path, "Microsoft.NET");
                if (Directory.Exists(pathFX))
                    m_ProbePaths.Add(pathFX.ToLower());
            }
            finally
            {
                m_Wired = true;
            }
        }
    }

    /// <summary>Loads the cached described by assemblyName.</summary>
    /// <param name="assemblyName">Name of the assembly.</param>
    /// <returns>An Assembly.</returns>

    private static Assembly
    LoadCached(
        string assemblyName
        )
    {
        return m_Cached.ContainsKey(assemblyName.ToLower()
            ) ? m_Cached[assemblyName.ToLower()] : null;
    }

    /// <summary>Loads the name described by assemblyName.</summary>
    /// <param name="assemblyName">Name of the assembly.</param>
    /// <returns>An Assembly.</returns>
    
    private static Assembly
    LoadName(
        string assemblyName
        )
    {
        Assembly assembly = null;
        Exception exception = null;
        try
        {
            try
            {
                //
                // NOTE: First try to load the assembly using its
                // NOTE: assembly name.
                //
                assembly = Assembly.Load(assemblyName);
            }
            catch (Exception e)
            {
                // The first failure is kept so that, if the partial-name load also finds nothing,
                // this more specific error is rethrown.
                exception = e;
                //
                // NOTE: That didn't work, so perhaps we can
                //       load the specified assembly using whatever
                //       is defined as its "default" version (e.g.
                //       Microsoft .NET Framework 4.0).
                //
                assembly = Assembly.LoadWithPartialName(assemblyName);
            }
        }
        catch (Exception e2)
        {
            HostBridge.ClrSetExceptionMessage(e2);
            throw;
        }
        if (assembly == null && exception != null)
            throw exception; /* NOTE: Original exception is important. */
        return assembly;
    }

    /// <summary>Loads from.</summary>
    /// <param name="assemblyFileName">Filename of the assembly file.</param>
    /// <returns>An Assembly.</returns>
    
    private static Assembly
    LoadFrom(
        string assemblyFileName
        )
    {
        Assembly assembly = LoadCached(assemblyFileName);
        if (assembly != null)
            return assembly;
        try
        {
            assembly = Assembly.LoadFile(assemblyFileName);
            AddCached(assemblyFileName, assembly);
        }
        catch (NotSupportedException)
        {
            // Falls back only when LoadFile throws NotSupportedException. Other failures return
            // null after recording the message.
            assembly = UnsafeLoadFrom(assemblyFileName);
        }
        catch (Exception e)
        {
            HostBridge.ClrSetExceptionMessage(e);
            assembly = null;
        }
        return assembly;
    }

    /// <summary>Unsafe load from.</summary>
    /// <param name="assemblyFileName">Filename of the assembly file.</param>
    /// <returns>An Assembly.</returns>
    
    private static Assembly
    UnsafeLoadFrom(
        string assemblyFileName
        )
    {
        Assembly assembly = null;
        try
        {
            assembly = Assembly.UnsafeLoadFrom(assemblyFileName);
            AddCached(assemblyFileName, assembly);
        }
        catch (Exception e)
        {
            HostBridge.ClrSetExceptionMessage(e);
            assembly = null;
        }
        return assembly;
    }

    /// <summary>Executes the 'load assembly' action.</summary>
    /// <exception cref="FileNotFoundException">Thrown when a file not found error occurs.</exception>
    /// <param name="assemblyName">Name of the assembly.</param>
    /// <returns>An Assembly.</returns>
    
    public static Assembly
    LoadAssembly(
        string assemblyName
        )
    {
        if (String.IsNullOrEmpty(assemblyName))
            throw new FileNotFoundException();
        // Read before any loading, in lower case, to match the lowered base path compared further
        // down.
        string workingDirectory =
            Directory.GetCurrentDirectory().ToLower();
        WireHandler();
        string formName = Path.GetFileName(assemblyName.ToLower());
        // Takes the file name without directory or .dll as the simple name; for example,
        // "C:\X\Foo.DLL" gives "foo".
        int index = formName.LastIndexOf(".dll");
        string formClass = (index < 0) ? formName :
            formName.Substring(0, index);
        bool isRooted = Path.IsPathRooted(assemblyName);

        //
        // NOTE: First, see if the assembly is rooted and
        //       can actually be found?
        //
        if (isRooted)
        {
            // A rooted name without .dll has the extension added before the file is looked up.
            string localFileName = (index < 0) ?
                (assemblyName + ".dll") : assemblyName;

            if (File.Exists(localFileName))
            {
                Assembly localAssembly = LoadFrom((index < 0) ?
                    (assemblyName + ".dll") : assemblyName);

                if (localAssembly != null)
                {
                    AddProbePath(Path.GetDirectoryName((index < 0) ?
                        (assemblyName + ".dll") : assemblyName));

                    return localAssembly;
                }
            }
        }

        //
        // NOTE: Next, try to deduce the location of the assembly
        //       based on presence of the assembly relative to
        //       one of the probing paths.
        //
        if (m_ProbePaths.Count > 0)
        {
            // Walks the probe paths newest first, so folders that earlier loads succeeded from are
            // tried before the defaults.
            for (int index2 = m_ProbePaths.Count; index2 > 0; index2--)
            {
                string probePath = m_ProbePaths[index2 - 1];

                // Tries the per-form subfolder layout, such as probe\foo\foo.dll, before a flat
                // probe\foo.dll.
                if (File.Exists(String.Format(@"{0}\{1}\{2}{3}",
                        probePath, formClass, formClass, ".dll")))
                {
                    Assembly assembly = LoadFrom(String.Format(@"{0}\{1}\{2}{3}",
                        probePath, formClass, formClass, ".dll"));

                    if (assembly != null)
                    {
                        AddProbePath(Path.GetDirectoryName(String.Format(
                            @"{0}\{1}\{2}{3}", probePath, formClass,
                            formClass, ".dll")));

                        return assembly;
                    }
                }

                if (File.Exists(String.Format(@"{0}\{1}{2}",
                        probePath, formClass, ".dll")))
                {
                    Assembly assembly = LoadFrom(String.Format(@"{0}\{1}{2}",
                        probePath, formClass, ".dll"));

                    if (assembly != null)
                    {
                        AddProbePath(Path.GetDirectoryName(String.Format(
                            @"{0}\{1}{2}", probePath, formClass, ".dll")));

                        return assembly;
                    }
                }
            }
        }

        //
        // NOTE: Next, try to deduce the location of the assembly based
        //       on presence of the assembly relative to the current
        //       working directory.
        //
        string basePath = GetBasePath().ToLower();

        // The working directory is searched only when it lies outside the base path, which the
        // probe paths already cover.
        if (!workingDirectory.StartsWith(basePath) &&
            File.Exists(String.Format(@"{0}\{1}{2}",
                workingDirectory, formClass, ".dll")))
        {
            Assembly assembly = LoadFrom(String.Format(@"{0}\{1}{2}", workingDirectory,
                formClass, ".dll"));

            if (assembly != null)
            {
                AddProbePath(Path.GetDirectoryName(String.Format(
                    @"{0}\{1}{2}", workingDirectory, formClass, ".dll")));

                return assembly;
            }
        }

        //
        // NOTE: Fallback and try again using assembly name.
        //
        return LoadName(formClass);
    }

    // NOTE: The cached assemblies.
    private static Dictionary<string, Assembly> m_Cached =
        new Dictionary<string, Assembly>();

    // NOTE: The assembly probe paths.
    private static List<string> m_ProbePaths = new List<string>();
    // NOTE: True when assembly resolved handler has been added.
    private static bool m_Wired = false;
}
