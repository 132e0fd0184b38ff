/*
 * Buffered Lucene input that refills its buffer from an AesFileStream. Clones made by Clone share
 * the original's stream and lock. For that reason ReadInternal seeks the stream to this input's
 * own position under the lock before reading, and only the original disposes the stream.
 */
using System;
using System.IO;

using Lucene.Net.Store;

namespace Sage.Data.Search.Encryption
{
    internal class AesFSIndexInput : BufferedIndexInput
    {
        private AesFileStream _stream;
        private readonly int _chunkSize;
        private readonly object _lock = new object();

        private bool _disposed;
        private bool _isClone;

        public AesFSIndexInput(FileInfo path, int bufferSize, int chunkSize, string password)
            : base("AesFSIndexInput(path=\"" + path?.FullName + "\")", bufferSize)
        {
            if (path == null)
            {
                throw new ArgumentNullException("path");
            }
            if (string.IsNullOrWhiteSpace(password))
            {
                throw new ArgumentNullException("password");
            }

            _chunkSize = chunkSize;
            _stream = new AesFileStream(path.FullName, password, FileMode.Open, FileAccess.Read, FileShare.ReadWrite);
        }

        protected override void Dispose(bool disposing)
        {
            if (_disposed || !disposing) 
                return;

            try
            {
                // A clone shares the stream, so disposing it only drops its reference; the stream
                // stays open until the original is disposed.
                if (!_isClone)
                {
                    _stream?.Dispose();
                }
            }
            finally
            {
                _disposed = true;
                _stream = null;
            }
        }

        public override object Clone()
        {
            var clone = (AesFSIndexInput)base.Clone();
            clone._isClone = true;
            return clone;
        }

        public virtual bool IsFDValid() { return _stream != null; }
        
        protected override void ReadInternal(byte[] b, int offset, int len)
        {
            lock (_lock)
            {
                var start = Position;
                // Another clone may have moved the shared stream, so it is repositioned to this
                // input's position whenever the two differ.
                if (start != _stream.Position)
                {
                    _stream.Seek(start, SeekOrigin.Begin);
                }
                var total = 0;
                do
                {
                    // Each call asks for at most _chunkSize bytes. With len 10000 and a chunk of
                    // 8192, it reads 8192 and then 1808; a short read simply loops again.
                    var readLength = total + _chunkSize > len ? len - total : _chunkSize;
                    var i = _stream.Read(b, offset + total, readLength);
                    if (i == 0)
                    {
                        throw new IOException("Attempt to read past end of stream.");
                    }
                    total += i;
                } while (total < len);
            }
        }

        /// <summary>
        /// Left empty because ReadInternal seeks the stream itself from Position on the next
        /// refill.
        /// </summary>
        protected override void SeekInternal(long position) { }
        public override long Length => _stream.Length;
    }
}
