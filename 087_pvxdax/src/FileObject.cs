/*
 * Read-only view over one FileInfo, exposing its last write time, extension, full name, file name,
 * directory and length in bytes; a null FileInfo is rejected at construction.
 */
using System;
using System.IO;

namespace pvxdax
{
    public class FileObject
    {
        private FileInfo _data;

        public FileObject(FileInfo data)
        {
            _data = data ?? throw new ArgumentNullException(nameof(data));
        }

        public DateTime DateTime => _data.LastWriteTime;
        public string Extension => _data.Extension;
        public string FileName => _data.FullName;
        public string Name => System.IO.Path.GetFileName(_data.FullName);
        public string Path => System.IO.Path.GetDirectoryName(_data.FullName);
        public long Size => _data.Length;
    }
}
