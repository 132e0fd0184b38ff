using System.IO;
using Lucene.Net.Analysis;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Analysis
{
    public sealed class IndexAnalyzer : Analyzer
    {
        private readonly IIndexEngine _engine;

        public IndexAnalyzer(IIndexEngine engine) { _engine = engine ?? new IndexEngine(IndexUtils.StopWords, IndexUtils.Substitutions); }
        public IndexAnalyzer() { _engine = new IndexEngine(IndexUtils.StopWords, IndexUtils.Substitutions); }

        /// <summary>
        /// The field name is ignored: every field gets the same tokenizer and the non-simple
        /// filter. Lucene's Analyzer keeps and reuses the components per thread.
        /// </summary>
        protected override TokenStreamComponents CreateComponents(string fieldName, TextReader reader)
        {
            var tokenizer = new IndexTokenizer(reader);
            return new TokenStreamComponents(tokenizer, new IndexFilter(tokenizer, _engine, false));
        }

        /// <summary>
        /// Gets underlying index analysis engine object.
        /// </summary>
        public IIndexEngine Engine { get { return _engine; } }
    }
}
