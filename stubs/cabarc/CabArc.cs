// Stands in for the Windows cabinet archiver (cabarc.exe) that the repository backup and restore
// run from the UR folder. "cabarc [-r] [-p] [-P <prefix>] N <cabinet> <files>" stores the files
// (wildcards allowed; -r searches subfolders too; -p keeps each file's path, less its root and the
// prefix) in a new cabinet; "cabarc [-o] X <cabinet> [<folder>\]" writes every file of the cabinet
// under the folder. Exit code 0 on success, 1 on any error.
using System;
using System.Collections.Generic;
using System.IO;

static class CabArc
{
    static int Main(string[] args)
    {
        bool recurse = false, paths = false;
        string prefix = "";
        var rest = new List<string>();
        for (int i = 0; i < args.Length; i++)
        {
            if (args[i] == "-r") recurse = true;
            else if (args[i] == "-p") paths = true;
            else if (args[i] == "-P" && i + 1 < args.Length) prefix = args[++i].Replace('/', '\\').Trim('\\');
            else if (args[i] != "-o") rest.Add(args[i]);
        }
        try
        {
            if (rest.Count < 2) throw new ArgumentException("No command or cabinet given");
            if (rest[0].ToUpperInvariant() == "N")
            {
                var files = new List<KeyValuePair<string, string>>();
                foreach (string spec in rest.GetRange(2, rest.Count - 2))
                {
                    string local = Cabinet.Local(spec), folder = Path.GetDirectoryName(local);
                    foreach (string file in Directory.GetFiles(folder == "" ? "." : folder, Path.GetFileName(local), recurse ? SearchOption.AllDirectories : SearchOption.TopDirectoryOnly))
                    {
                        string full = Path.GetFullPath(file);
                        string name = paths ? full.Substring(Path.GetPathRoot(full).Length).Replace(Path.DirectorySeparatorChar, '\\') : Path.GetFileName(full);
                        if (paths && prefix != "" && name.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)) name = name.Substring(prefix.Length).TrimStart('\\');
                        files.Add(new KeyValuePair<string, string>(name, full));
                    }
                }
                if (files.Count == 0) throw new FileNotFoundException("No files found");
                Cabinet.Write(rest[1], files);
            }
            else if (rest[0].ToUpperInvariant() == "X")
            {
                string folder = rest.Count > 2 ? Cabinet.Local(rest[rest.Count - 1]) : ".";
                foreach (var file in Cabinet.Read(Cabinet.Local(rest[1])))
                {
                    string target = Path.Combine(folder, Cabinet.Local(file.Key));
                    Directory.CreateDirectory(Path.GetDirectoryName(target));
                    File.WriteAllBytes(target, file.Value);
                }
            }
            else throw new ArgumentException("Unknown command " + rest[0]);
            return 0;
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine(ex.Message);
            return 1;
        }
    }
}
