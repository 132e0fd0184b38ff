/*
 * Buffered Lucene output that writes each filled buffer to an AesFileStream opened with
 * OpenOrCreate and read-write access, flushing the stream after every write.
 */
using System;
using System.IO;

using Lucene.Net.Store;

namespace Sage.Data.Search.Encryption
{
    internal class AesFSIndexOutput : BufferedIndexOutput
    {
        private AesFileStream _stream;
        private bool _disposed;

        public AesFSIndexOutput(FileInfo path, string password)
        {
            if (path == null)
            {
                throw new ArgumentNullException("path");
            }
            if (string.IsNullOrWhiteSpace(password))
            {
                throw new ArgumentNullException("password");
            }
            _stream = new AesFileStream(path.FullName, password, FileMode.OpenOrCreate, FileAccess.ReadWrite);
        }

        protected override void Dispose(bool disposing)
        {
            if (_disposed || !disposing) 
                return;

            try
            {
                // Flush pushes any buffered bytes through FlushBuffer first; disposing the stream
                // before this would lose them.
                Flush();
                _stream?.Dispose();
            }
            finally
            {
                _disposed = true;
                _stream = null;
            }
        }

        protected override void FlushBuffer(byte[] b, int offset, int size)
        {
            try
            {
                _stream.Write(b, offset, size);
            }
            finally
            {
                // Runs in finally so the stream is flushed even when the write throws.
                _stream.Flush();
            }
        }

        public override void Seek(long pos)
        {
            try
            {
                base.Seek(pos);
            }
            finally
            {
                // base.Seek flushes pending bytes at the old position before the stream is moved,
                // so later buffers are written at pos.
                _stream.Seek(pos, SeekOrigin.Begin);
            }
        }

        public override long Length { get { return _stream.Length; } set { _stream.SetLength(value); } }
    }
}
