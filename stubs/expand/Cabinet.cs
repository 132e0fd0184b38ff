// Stands in for the Windows cabinet file format as the cabinet tools read and write it (the
// stand-ins expand, MAKECAB and cabarc share this file): one folder, whose data is read stored or
// MSZIP-compressed and written stored. Names inside a cabinet use backslashes.
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;

static class Cabinet
{
    /// <summary>The files of a cabinet with one folder, by name, in their order.</summary>
    public static List<KeyValuePair<string, byte[]>> Read(string cabinet)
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
                result.Add(new KeyValuePair<string, byte[]>(Encoding.UTF8.GetString(name.ToArray()), bytes));
            }
            return result;
        }
    }

    /// <summary>
    /// Writes a new cabinet holding the given files (name in the cabinet, file to read) in one
    /// stored folder, in data blocks of 32 KB.
    /// </summary>
    public static void Write(string cabinet, IList<KeyValuePair<string, string>> files)
    {
        var data = new MemoryStream();
        var entries = new BinaryWriter(new MemoryStream());
        foreach (var file in files)
        {
            byte[] bytes = File.ReadAllBytes(Local(file.Value));
            DateTime at = File.GetLastWriteTime(Local(file.Value));
            byte[] name = Encoding.UTF8.GetBytes(file.Key);
            entries.Write((uint)bytes.Length);
            entries.Write((uint)data.Length);    // offset in the folder's data
            entries.Write((ushort)0);            // folder index
            entries.Write((ushort)(((at.Year - 1980) << 9) | (at.Month << 5) | at.Day));
            entries.Write((ushort)((at.Hour << 11) | (at.Minute << 5) | (at.Second / 2)));
            entries.Write((ushort)(name.Length == file.Key.Length ? 0x20 : 0xA0));   // archive, UTF-8 name
            entries.Write(name);
            entries.Write((byte)0);
            data.Write(bytes, 0, bytes.Length);
        }
        int blocks = (int)((data.Length + 32767) / 32768);
        uint firstFile = 36 + 8, firstData = firstFile + (uint)entries.BaseStream.Length;
        using (var w = new BinaryWriter(File.Create(Local(cabinet))))
        {
            w.Write(Encoding.ASCII.GetBytes("MSCF"));
            w.Write(0u);
            w.Write(firstData + (uint)(blocks * 8) + (uint)data.Length);
            w.Write(0u);
            w.Write(firstFile);
            w.Write(0u);
            w.Write((byte)3); w.Write((byte)1);  // version 1.3
            w.Write((ushort)1); w.Write((ushort)files.Count); w.Write((ushort)0);
            w.Write((ushort)0); w.Write((ushort)0);  // set id, cabinet number
            w.Write(firstData); w.Write((ushort)blocks); w.Write((ushort)0);   // the folder: stored
            w.Write(((MemoryStream)entries.BaseStream).ToArray());
            for (int b = 0; b < blocks; b++)
            {
                int n = (int)Math.Min(32768, data.Length - b * 32768L);
                w.Write(0u);                     // no checksum
                w.Write((ushort)n); w.Write((ushort)n);
                w.Write(data.GetBuffer(), b * 32768, n);
            }
        }
    }

    /// <summary>A path as the callers write it (backslashes), for this machine.</summary>
    public static string Local(string path) => path.Replace('\\', Path.DirectorySeparatorChar);
}
