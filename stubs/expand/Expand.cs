// Stands in for the Windows cabinet expander (expand.exe) that the report import and update code
// runs from the UR folder: "expand <cabinet> <destination> [-F:*]". It reads a cabinet whose data
// is stored or MSZIP-compressed and writes its first file to <destination>, or with -F:* every
// file into the <destination> folder. Exit code 0 on success, 1 when no files are given and -1
// when the input can't be opened or read.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;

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
            foreach (var file in Read(paths[0]))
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

    /// <summary>The files of a cabinet with one folder, by name, in their order.</summary>
    static List<KeyValuePair<string, byte[]>> Read(string cabinet)
    {
        using (var r = new BinaryReader(File.OpenRead(cabinet)))
        {
            if (Encoding.ASCII.GetString(r.ReadBytes(4)) != "MSCF") throw new InvalidDataException(cabinet + " is not a cabinet");
            r.ReadBytes(12);                    // reserved, cabinet size, reserved
            uint firstFile = r.ReadUInt32();
            r.ReadBytes(6);                     // reserved, version
            int folders = r.ReadUInt16(), files = r.ReadUInt16(), flags = r.ReadUInt16();
            r.ReadBytes(4);                     // set id, cabinet number
            int folderReserve = 0, dataReserve = 0;
            if ((flags & 4) != 0)
            {
                int headerReserve = r.ReadUInt16();
                folderReserve = r.ReadByte();
                dataReserve = r.ReadByte();
                r.ReadBytes(headerReserve);
            }
            uint firstData = r.ReadUInt32();
            int blocks = r.ReadUInt16(), compression = r.ReadUInt16() & 0xF;
            if (folders != 1 || compression > 1) throw new NotSupportedException("Only single-folder stored or MSZIP cabinets are read");

            var data = new MemoryStream();
            r.BaseStream.Position = firstData;
            for (int b = 0; b < blocks; b++)
            {
                r.ReadUInt32();                 // checksum
                int packed = r.ReadUInt16();
                r.ReadUInt16();                 // unpacked size
                r.ReadBytes(dataReserve);
                byte[] block = r.ReadBytes(packed);
                if (compression == 0) { data.Write(block, 0, block.Length); continue; }
                using (var inflate = new DeflateStream(new MemoryStream(block, 2, block.Length - 2), CompressionMode.Decompress))
                    inflate.CopyTo(data);       // each MSZIP block: "CK" then a deflate stream
            }

            var result = new List<KeyValuePair<string, byte[]>>();
            r.BaseStream.Position = firstFile;
            for (int f = 0; f < files; f++)
            {
                int size = (int)r.ReadUInt32(), offset = (int)r.ReadUInt32();
                r.ReadBytes(8);                 // folder index, date, time, attributes
                var name = new List<byte>();
                for (byte c = r.ReadByte(); c != 0; c = r.ReadByte()) name.Add(c);
                var bytes = new byte[size];
                Array.Copy(data.GetBuffer(), offset, bytes, 0, size);
                result.Add(new KeyValuePair<string, byte[]>(Encoding.ASCII.GetString(name.ToArray()), bytes));
            }
            return result;
        }
    }
}
