using System;
using System.IO;
using Lucene.Net.Analysis;
using Lucene.Net.Util;

namespace Sage.Data.Search.Analysis
{
    public class IndexTokenizer : CharTokenizer
    {
        // Special delimiter character used for term selection.
        private static readonly char _delimiter = Convert.ToChar(Convert.ToUInt16("0x"+"0160", 16));

        /// <summary>
        /// Only whitespace, the delimiter, parentheses and double quotes split tokens. '-' and '.'
        /// stay inside, so "800-123-4567" and initials like "n." reach IndexFilter whole.
        /// </summary>
        protected override bool IsTokenChar(char c)
        {
            return !(Char.IsWhiteSpace(c) || c == _delimiter || c == '(' || c == ')' || c == '\"');
        }

        protected override char Normalize(char c)
        {
            return Char.ToLower(c);
        }

        public IndexTokenizer(TextReader input) : base(input) { }
        public IndexTokenizer(AttributeSource source, TextReader input) : base(source, input) { }
        public IndexTokenizer(AttributeSource.AttributeFactory factory, TextReader input) : base(factory, input) { }

    }
}
