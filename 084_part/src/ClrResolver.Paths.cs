using System;
using System.IO;
using System.Reflection;

internal partial class ClrResolver
{
    /// <summary>The folder of the host program, where the probing starts.</summary>
    private static string
    GetBasePath()
    {
        string path = AppDomain.CurrentDomain.BaseDirectory;
        return String.IsNullOrEmpty(path) ? null : path.TrimEnd('\\', '/');
    }

    /// <summary>Resolves an assembly the runtime can't find from the probe paths, newest first.</summary>
    private static Assembly
    ResolveHandler(
        object sender,
        ResolveEventArgs args
        )
    {
        string[] tokens = DecodeName(args.Name);
        if (tokens.Length == 0)
            return null;
        for (int index = m_ProbePaths.Count; index > 0; index--)
        {
            string fileName = Path.Combine(m_ProbePaths[index - 1], tokens[0] + ".dll");
            if (File.Exists(fileName))
                return LoadFrom(fileName);
        }
        return null;
    }
}
