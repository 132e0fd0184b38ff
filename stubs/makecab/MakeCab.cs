// Stands in for the Windows cabinet maker (MAKECAB.EXE) that report export and workbook
// compression run from the UR folder: "MAKECAB <source> <cabinet>" stores the source file, under
// its own name, in a new cabinet. Exit code 0 on success, 1 when no files are given and -1 when
// the source can't be read or the cabinet written.
using System;
using System.Collections.Generic;
using System.IO;

static class MakeCab
{
    static int Main(string[] args)
    {
        if (args.Length < 2) return 1;
        try
        {
            Cabinet.Write(args[1], new[] { new KeyValuePair<string, string>(Path.GetFileName(Cabinet.Local(args[0])), args[0]) });
            return 0;
        }
        catch (Exception ex)
        {
            Console.Error.WriteLine(ex.Message);
            return -1;
        }
    }
}
