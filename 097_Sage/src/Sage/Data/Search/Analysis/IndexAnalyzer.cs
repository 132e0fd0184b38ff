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
        /// filter.
        /// </summary>
        public override TokenStream TokenStream(string fieldName, TextReader reader)
        {
            return new IndexFilter(new IndexTokenizer(reader), _engine, false);
        }

        public override TokenStream ReusableTokenStream(string fieldName, TextReader reader)
        {
            // Reuse keeps one filter in PreviousTokenStream, which Lucene's Analyzer holds per
            // thread. Later calls only reset its tokenizer to the new reader.
            var tokenizer = (IndexFilter)PreviousTokenStream;
            if (tokenizer == null)
            {
                PreviousTokenStream = tokenizer = new IndexFilter(new IndexTokenizer(reader), _engine, false);
                return tokenizer;
            }
            // Not null here, since the filter was always built over an IndexTokenizer.
            tokenizer.FilterTokenizer.Reset(reader);

            return tokenizer;
        }

        /// <summary>
        /// Gets underlying index analysis engine object.
        /// </summary>
        public IIndexEngine Engine { get { return _engine; } }
    }
}
