using System;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using Sage.Data.Search;
using Sage.Data.Search.Interfaces;
using Sage.Data.Search.Selectors;
using Xunit;

public class IndexTests
{
    static void Fill(IIndexDocument doc)
    {
        var name = doc.Fields.Add("Name");
        var code = doc.Fields.AddKeyed("Code");
        doc.BeginUpdate();
        foreach (var row in new[] { new[] { "C300", "John Smith, 12 N. Main St" }, new[] { "A100", "Mary Smith" }, new[] { "B200", "The Jones and Sons" } })
        {
            code.Value = row[0];
            name.Value = row[1];
            doc.Add();
        }
        doc.EndUpdate();
    }

    static string[] Codes(ISelectorResults results) => results.Select(r => r.Value("Code")).ToArray();

    [Fact]
    public void IndexIsBuiltAndSearched()
    {
        using (var index = Index.OpenTempIndex())
        {
            Fill(index.Document);
            Assert.Equal(3, index.Document.Count);
            Assert.Equal(new[] { "code", "name" }, index.GetFieldNames().OrderBy(n => n));

            var selector = new Selector();
            selector.Terms.Add(index.Document.Fields["name"], "smith");
            selector.Sort.Add(index.Document.Fields["code"]);
            using (var results = index.Document.Select(selector))
                Assert.Equal(new[] { "A100", "C300" }, Codes(results));

            selector.Range.Set(index.Document.Fields["code"], "B000", "C999");
            Assert.Equal(new[] { "C300" }, Codes(index.Document.Select(selector)));

            selector.Clear();
            selector.Terms.Add(index.Document, "north street");
            Assert.Equal(new[] { "C300" }, Codes(index.Document.Select(selector)));

            selector.Clear();
            selector.Range.Set(index.Document.Fields["code"], null, "B200");
            selector.Range.IncludeEndTerm = false;
            Assert.Equal(1, index.Document.Delete(selector));
            Assert.Equal(2, index.Document.All().Count);
            Assert.True(Index.IsValidIndex(index.Folder));
        }
    }

    [Fact]
    public void EncryptedIndexReopensWithItsPassword()
    {
        string folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName());
        using (var index = Index.OpenEncryptedIndex(folder, "s3cret"))
            Fill(index.Document);
        try
        {
            Assert.True(Index.IsEncryptedIndex(folder));
            Assert.True(Index.IsValidEncryptedIndex(folder));
            using (var index = Index.OpenEncryptedIndex(folder, "s3cret"))
                Assert.Equal(3, index.Document.Count);
            Assert.Throws<CryptographicException>(() => Index.OpenEncryptedIndex(folder, "wrong"));
            Assert.Throws<ArgumentNullException>(() => Index.OpenEncryptedIndex(folder, " "));
        }
        finally { Directory.Delete(folder, true); }
    }

    [Fact]
    public void TempEncryptedIndexFolderGoesOnDispose()
    {
        string folder;
        using (var index = Index.OpenTempEncryptedIndex("s3cret"))
        {
            folder = index.Folder;
            Fill(index.Document);
            Assert.True(Index.IsValidEncryptedIndex(folder));
        }
        Assert.False(Directory.Exists(folder));
    }

    [Fact]
    public void WrongPasswordLeavesTheFileFree()
    {
        string path = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".aes");
        try
        {
            using (var stream = new AesFileStream(path, "s3cret", FileMode.Create))
                stream.Write(new byte[] { 1, 2, 3 }, 0, 3);
            Assert.Throws<CryptographicException>(() => new AesFileStream(path, "wrong", FileMode.Open));
            using (new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
        }
        finally { File.Delete(path); }
    }

    [Fact]
    public void MemoryIndexMergesIntoAnother()
    {
        using (var source = Index.OpenMemoryIndex())
        using (var target = Index.OpenMemoryIndex())
        {
            Fill(source.Document);
            target.MergeIndex(source);
            Assert.Equal(3, target.Document.Count);
            Assert.False(Index.IsEncryptedIndex(Path.GetTempPath()));
        }
    }

    [Theory]
    [InlineData("Call 800-123-4567 now", "call|8001234567|now")]
    [InlineData("The house of J. Smith, 5 N. Oak Ave.", "house|smith|north|oak|avenue")]
    public void AnalyzerRewritesTerms(string text, string terms)
    {
        using (var index = Index.OpenMemoryIndex())
        {
            var field = index.Document.Fields.Add("Text");
            field.Value = text;
            Assert.Equal(terms, string.Join("|", index.Document.Analyze("text")));
        }
    }
}
