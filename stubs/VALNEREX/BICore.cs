// Stands in for the server manager's COM object VALNEREX.BICore: its products' repository lists
// (code, type, paths, connection of each registered repository). The list of a product is kept in
// an XML file of the user's application data, so what one program registers the next one reads.
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Xml.Serialization;

namespace VALNEREX
{
    [ProgId("VALNEREX.BICore")]
    public class BICore
    {
        // Kept as given; the stand-in has no product accounts to check it against.
        public string EntryPassword { get; set; }

        // One product object per id, as the server keeps it: what is added through one call is
        // saved through the next.
        private readonly Dictionary<int, Product> mProducts = new Dictionary<int, Product>();

        public Product Product(int id) => mProducts.TryGetValue(id, out var p) ? p : mProducts[id] = new Product(id);
    }

    public class Product
    {
        internal Product(int id) { RepositoryManager = new RepositoryManager(id); }
        public RepositoryManager RepositoryManager { get; }
    }

    public class RepositoryManager
    {
        private readonly string mFile;

        internal RepositoryManager(int productId)
        {
            mFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "VALNEREX", "Product" + productId + ".xml");
            RepositoriesCollection = new RepositoriesCollection();
            if (File.Exists(mFile))
                using (var s = File.OpenRead(mFile))
                    RepositoriesCollection.List = (List<Repository>)Serializer.Deserialize(s);
        }

        private static readonly XmlSerializer Serializer = new XmlSerializer(typeof(List<Repository>));

        public RepositoriesCollection RepositoriesCollection { get; }

        public Repository GetNewRepository() => new Repository();

        public void AddRepository(Repository repository) => RepositoriesCollection.List.Add(repository);

        public void Save()
        {
            Directory.CreateDirectory(Path.GetDirectoryName(mFile));
            using (var s = File.Create(mFile))
                Serializer.Serialize(s, RepositoriesCollection.List);
        }
    }

    /// <summary>Numbered from 1.</summary>
    public class RepositoriesCollection
    {
        internal List<Repository> List = new List<Repository>();
        public int Count => List.Count;
        public Repository this[int index] => List[index - 1];
    }

    public class Repository
    {
        public int Type { get; set; }
        public string Code { get; set; }
        public string TemplatesPath { get; set; }
        public string CubesPath { get; set; }
        public string BIEngine { get; set; }
        public RepositoryConnection Connection { get; set; } = new RepositoryConnection();
    }

    public class RepositoryConnection
    {
        public string Server { get; set; }
        public string Catalog { get; set; }
        public string UserID { get; set; }
        public string Password { get; set; }
    }
}
