using Sage.Data.Search.Analysis;
using Sage.Data.Search.Encryption;
using Sage.Data.Search.Interfaces;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using Directory = Lucene.Net.Store.Directory;
using IIndex = Sage.Data.Search.Interfaces.IIndex;

namespace Sage.Data.Search
{
    /// <summary>Indexed search engine document container.</summary>
    public sealed class Index : IIndex, IDisposable
    {
        private const string IndexPath = "INDEX";
        private readonly IIndexEngine _analysisEngine;
        private readonly Boolean _temporary;

        private readonly IIndexDocument _document;
        private readonly Directory _store;

        private readonly Lucene.Net.Analysis.Analyzer _analyzer;
        private Boolean _disposed;
        private static bool CheckEncryptedIndex(string folderName, bool latest)
        {
            if (string.IsNullOrEmpty(folderName))
            {
                throw new ArgumentNullException("folderName");
            }

            if (!System.IO.Directory.Exists(folderName))
            {
                return false;
            }

            if (!IsValidIndex(folderName))
            {
                return false;
            }

            string[] files = System.IO.Directory.GetFiles(folderName);
            byte[] array = new byte[16];

            if (files.Length == 0)
            {
                return false;
            }

            using (FileStream fileStream = new FileStream(files[0], FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            {
                fileStream.Read(array, 0, array.Length);

                if (latest)
                {
                    return AesExtensions.Compare(array, AesConstants.V2Identifier.ToByteArray());
                }

                return AesExtensions.Compare(array, AesConstants.V1Identifier.ToByteArray()) || AesExtensions.Compare(array, AesConstants.V2Identifier.ToByteArray());
            }
        }

        private void Dispose(Boolean disposing)
        {
            if (!disposing || _disposed)
            {
                return;
            }

            try
            {
                var path = GetFolder();

                if (_document != null)
                {
                    _document.ReleaseRef();
                    _document.Dispose();
                }

                _analyzer?.Dispose();
                _store?.Dispose();

                if (!_temporary || path == null || !System.IO.Directory.Exists(path))
                {
                    return;
                }

                try
                {
                    System.IO.Directory.Delete(path, true);
                }
                catch
                {
                    // The directory or one of its files (unlikely) is in use.
                    // Avoid unexpected exception messages during disposal.
                }
            }
            finally
            {
                _disposed = true;
            }
        }

        private IList<String> GetFiles()
        {
            return !Lucene.Net.Index.DirectoryReader.IndexExists(_store) ? new List<String>() : new List<String>(_store.ListAll());
        }

        private static String[] GetFiles(String folderName)
        {
            var result = new String[0];

            if (String.IsNullOrEmpty(folderName))
            {
                return result;
            }

            if (!System.IO.Directory.Exists(folderName))
            {
                return result;
            }

            if (File.Exists(folderName))
            {
                return result;
            }

            var files = System.IO.Directory.GetFiles(folderName);
            var names = new String[files.Length];

            for (var index = 0; index < files.Length; index++)
            {
                names[index] = Path.GetFileName(files[index]);
            }

            return names;
        }

        private Lucene.Net.Index.IndexReader GetReader()
        {
            return !Lucene.Net.Index.DirectoryReader.IndexExists(_store) ? null : Lucene.Net.Index.DirectoryReader.Open(_store);
        }

        private String GetFolder()
        {
            var dir = _store as Lucene.Net.Store.FSDirectory;
            return dir?.Directory.FullName;
        }

        private Index(Directory store, Boolean temporary = false)
        {
            if (store == null)
            {
                throw new ArgumentNullException("store");
            }

            _analysisEngine = new IndexEngine(IndexUtils.StopWords, IndexUtils.Substitutions);
            _analyzer = new IndexAnalyzer(_analysisEngine);
            _document = new IndexDocument(store, _analyzer);

            _temporary = temporary;
            _store = store;
        }

        /// <summary> Finalizer for this index. </summary>
        ~Index()
        {
            Dispose(false);
        }

        /// <summary>Releases all resources used by this index.</summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>Opens an index at the specified folder.</summary>
        /// <param name="folderName">The folder where the index is located.</param>
        /// <returns>The opened index.</returns>
        public static Index OpenIndex(String folderName, Boolean temporary = false)
        {
            if (String.IsNullOrEmpty(folderName))
            {
                throw new ArgumentNullException("folderName");
            }

            return new Index(Lucene.Net.Store.FSDirectory.Open(new DirectoryInfo(folderName)), temporary);
        }

        /// <summary>Opens the default index.</summary>
        /// <returns>The opened index.</returns>
        public static Index OpenIndex()
        {
            return OpenIndex(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) ?? String.Empty, IndexPath));
        }

        /// <summary>Opens an encrypted index at the specified folder.</summary>
        /// <param name="password">The password for the encrypted index.</param>
        /// <returns>The opened index.</returns>
        public static Index OpenEncryptedIndex(String password)
        {
            return OpenEncryptedIndex(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) ?? String.Empty, IndexPath), password);
        }

        /// <summary>Opens an encrypted index at the specified folder.</summary>
        /// <param name="folderName">The folder where the encrypted index is located.</param>
        /// <param name="password">The password for the encrypted index.</param>
        /// <returns>The opened index.</returns>
        public static Index OpenEncryptedIndex(String folderName, String password)
        {
            if (String.IsNullOrEmpty(folderName))
            {
                throw new ArgumentNullException("folderName");
            }

            if (String.IsNullOrWhiteSpace(password))
            {
                throw new ArgumentNullException("password");
            }

            var result = new Index(new AesFSDirectory(new DirectoryInfo(folderName), password));

            try
            {
                // The exception could be thrown later when Lucene tries to read the encrypted index header.
                // We need to unset the store and deconstruct the temporary index before the exception propagates.

                var _ = result.Document.Count;
            }
            catch (CryptographicException)
            {
                result.Dispose();
                throw;
            }

            return result;
        }

        /// <summary>Indicates whether the specified folder contains a valid index.</summary>
        /// <param name="folderName">The folder in which to search for an index.</param>
        /// <returns>True if the folder contains a valid index, false otherwise.</returns>
        public static Boolean IsValidIndex(String folderName)
        {
            if (String.IsNullOrEmpty(folderName))
            {
                throw new ArgumentNullException("folderName");
            }

            if (!System.IO.Directory.Exists(folderName))
            {
                return false;
            }

            var fileList = GetFiles(folderName);

            if (fileList.Length == 0)
            {
                return false;
            }

            return Lucene.Net.Index.SegmentInfos.GetLastCommitGeneration(fileList) != -1;
        }

        /// <summary>Indicates whether the specified folder contains a valid encrypted index.</summary>
        /// <param name="folderName">The folder in which to search for an index.</param>
        /// <returns>True if the folder contains a valid encrypted index, false otherwise.</returns>
        public static Boolean IsEncryptedIndex(String folderName)
        {
            return CheckEncryptedIndex(folderName, false);
        }

        /// <summary>Indicates whether the specified folder contains a valid and latest encrypted index.</summary>
        /// <param name="folderName">The folder in which to search for an index.</param>
        /// <returns>True if the folder contains a valid and latest encrypted index, false otherwise.</returns>
        public static Boolean IsValidEncryptedIndex(String folderName)
        {
            return CheckEncryptedIndex(folderName, true);
        }

        /// <summary> Creates an encrypted index in a new folder under the temporary files directory. </summary>
        /// <param name="password">The password to use for the encrypted index.</param>
        /// <returns>The newly created encrypted index.</returns>
        public static Index OpenTempEncryptedIndex(String password)
        {
            if (String.IsNullOrWhiteSpace(password))
            {
                throw new ArgumentNullException("password");
            }

            return new Index(new AesFSDirectory(new DirectoryInfo(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())), password), true);
        }

        /// <summary>Creates a temporary index in the tempoary files directory.</summary>
        /// <returns>The newly created temporary index.</returns>
        public static Index OpenTempIndex()
        {
            return OpenIndex(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName()), true);
        }

        /// <summary>Creates an index that can exist fully in memory.</summary>
        /// <returns>The newly created in-memory index.</returns>
        public static Index OpenMemoryIndex()
        {
            return new Index(new Lucene.Net.Store.RAMDirectory());
        }

        /// <summary>Gets the complete field list stored in the index.</summary>
        /// <returns>The index field list.</returns>
        public IList<String> GetFieldNames()
        {
            if (!Lucene.Net.Index.DirectoryReader.IndexExists(_store))
            {
                return new List<String>();
            }

            using (var reader = Lucene.Net.Index.DirectoryReader.Open(_store))
            {
                return Lucene.Net.Index.MultiFields.GetMergedFieldInfos(reader).Select(f => f.Name).ToList();
            }
        }

        /// <summary>Gets the complete field list as fields that can be added to an index.</summary>
        /// <returns>The index field list.</returns>
        public IList<IIndexField> GetFields()
        {
            var result = new List<IIndexField>();

            if (!Lucene.Net.Index.DirectoryReader.IndexExists(_store))
            {
                return result;
            }

            using (var reader = Lucene.Net.Index.DirectoryReader.Open(_store))
            {
                if (reader.NumDocs == 0)
                {
                    return result;
                }

                var fields = reader.Document(0).Fields;

                result.AddRange(fields
                    .Select(field => new { field, store = field.IndexableFieldType.IsStored ? Lucene.Net.Documents.Field.Store.YES : Lucene.Net.Documents.Field.Store.NO })
                    .Select(t => new { t.field, t.store, index = t.field.IndexableFieldType.IsTokenized ? Lucene.Net.Documents.Field.Index.ANALYZED : Lucene.Net.Documents.Field.Index.NOT_ANALYZED })
                    .Select(t => new IndexField(new Lucene.Net.Documents.Field(t.field.Name.ToLower(), String.Empty, t.store, t.index), _analyzer))
                    .ToList());
            }

            return result;
        }

        /// <summary> Merges the specified index into this one. </summary>
        /// <param name="index">Index that will be merged into this one.</param>
        public void MergeIndex(IIndex index)
        {
            if (index == null)
            {
                throw new ArgumentNullException("index");
            }

            using (var reader = index.Reader)
            {
                if (reader == null)
                {
                    return;
                }

                _document.BeginUpdate();

                try
                {
                    _document.AddIndexes(reader);
                }
                finally
                {
                    _document.EndUpdate();
                }
            }
        }

        /// <summary> Gets the analysis engine for the index. </summary>
        public IIndexEngine AnalysisEngine
        {
            get
            {
                return _analysisEngine;
            }
        }

        /// <summary>Gets the underlying document of the index.</summary>
        public IIndexDocument Document
        {
            get
            {
                return _document;
            }
        }

        /// <summary> Gets a value indicating whether the index exists. </summary>
        public Boolean Exists
        {
            get
            {
                return Lucene.Net.Index.DirectoryReader.IndexExists(_store);
            }
        }

        /// <summary>Gets the index file list.</summary>
        public IList<String> Files
        {
            get
            {
                return GetFiles();
            }
        }

        /// <summary> Gets the index folder path. </summary>
        public String Folder
        {
            get
            {
                return GetFolder();
            }
        }

        /// <summary> Gets a new reader for the index, or null if the index does not exist. </summary>
        public Lucene.Net.Index.IndexReader Reader
        {
            get
            {
                return GetReader();
            }
        }
    }
}
