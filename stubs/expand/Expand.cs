// Stands in for the Windows cabinet expander (expand.exe) that the report import and update code
// runs from the UR folder: "expand <cabinet> <destination> [-F:*]". It reads a cabinet whose data
// is stored or MSZIP-compressed and writes its first file to <destination>, or with -F:* every
// file into the <destination> folder. Exit code 0 on success, 1 when no files are given and -1
// when the input can't be opened or read.
using System;
using System.Collections.Generic;
using System.IO;

static class Expand
{
    static int Main(string[] args)
    {
        var paths = new List<string>();
        bool all = false;
        foreach (string a in args)
        {
            if (a.ToUpperInvariant() == "-F:*") all = true; else paths.Add(a);
        }
        if (paths.Count < 2) return 1;
        try
        {
            foreach (var file in Cabinet.Read(paths[0]))
            {
                File.WriteAllBytes(all ? Path.Combine(paths[1], file.Key) : paths[1], file.Value);
                if (!all) break;
            }
            return 0;
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine(ex.Message);
            return -1;
        }
    }
}
