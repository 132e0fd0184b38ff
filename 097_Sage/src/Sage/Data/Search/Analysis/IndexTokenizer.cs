/*
 * Splits text into lower-cased tokens for IndexFilter. Only whitespace, parentheses, double quotes
 * and one extra delimiter character end a token, so other punctuation stays inside it, as in
 * "555-555-5555" or "n.", and is handled downstream.
 */
using System;
using System.IO;
using Lucene.Net.Analysis;
using Lucene.Net.Analysis.Util;
using Lucene.Net.Util;

namespace Sage.Data.Search.Analysis
{
    public sealed class IndexTokenizer : CharTokenizer
    {
        // Special delimiter character used for term selection.
        private static readonly char _delimiter = Convert.ToChar(Convert.ToUInt16("0x"+"0160", 16));

        protected override bool IsTokenChar(int c)
        {
            return !(Char.IsWhiteSpace((char)c) || c == _delimiter || c == '(' || c == ')' || c == '\"');
        }

        protected override int Normalize(int c)
        {
            return Char.ToLower((char)c);
        }

        public IndexTokenizer(TextReader input) : base(LuceneVersion.LUCENE_48, input) { }
        public IndexTokenizer(AttributeSource.AttributeFactory factory, TextReader input) : base(LuceneVersion.LUCENE_48, factory, input) { }

    }
}
