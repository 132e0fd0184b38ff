/*
 * A file-system Lucene directory whose index files pass through AesFileStream with one password
 * per directory instance. CreateOutput and OpenInput wrap each file in AesFSIndexOutput or
 * AesFSIndexInput. FileLength reports the length seen through that stream instead of the raw file
 * size.
 */
using System.IO;

using Lucene.Net.Store;

using Directory = Lucene.Net.Store.Directory;

namespace Sage.Data.Search.Encryption
{
    public class AesFSDirectory : FSDirectory
    {
        /// <summary>
        /// Never checked here; a null or blank value makes the input or output constructor throw
        /// ArgumentNullException when a file is opened.
        /// </summary>
        private readonly string _password;

        public AesFSDirectory(string path, LockFactory lockFactory, string password)
            : this(new DirectoryInfo(path), lockFactory, password) { }

        public AesFSDirectory(string path, string password)
            : this(new DirectoryInfo(path), null, password) { }
        
        public AesFSDirectory(DirectoryInfo path, LockFactory lockFactory, string password)
            : base(path, lockFactory) { _password = password; }

        public AesFSDirectory(DirectoryInfo path, string password)
            : this(path, null, password) { }
        
        public override long FileLength(string name)
        {
            EnsureOpen();
            var file = new FileInfo(Path.Combine(Directory.FullName, name));
            var length = file.Length;
            if (length == 0 && !file.Exists)
            {
                throw new FileNotFoundException(name);
            }
            using (var stream = new AesFileStream(file.FullName, _password, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                return stream.Length;
            }
        }

        public override IndexOutput CreateOutput(string name, IOContext context)
        {
            // EnsureCanWrite runs first so the directory is ready before the file is opened with
            // OpenOrCreate.
            EnsureOpen();
            EnsureCanWrite(name);
            return new AesFSIndexOutput(new FileInfo(Path.Combine(m_directory.FullName, name)), _password);
        }

        public override IndexInput OpenInput(string name, IOContext context)
        {
            EnsureOpen();
            // The buffer size comes from the IOContext, and FSDirectory's ReadChunkSize caps how
            // many bytes each stream read asks for.
            return new AesFSIndexInput(new FileInfo(Path.Combine(m_directory.FullName, name)), BufferedIndexInput.GetBufferSize(context), ReadChunkSize, _password);
        }
    }
}
