using System;
using System.Collections.Generic;
using Lucene.Net.Analysis;
using Lucene.Net.Analysis.TokenAttributes;
using Lucene.Net.Documents;
using Sage.Data.Search.Analysis;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search
{
    /// <summary>One field of the index document: a Lucene field and the analyzer its value goes through.</summary>
    public sealed class IndexField : IIndexField
    {
        private readonly Field _field;
        private readonly Analyzer _analyzer;

        public IndexField(Field field, Analyzer analyzer)
        {
            _field = field ?? throw new ArgumentNullException("field");
            _analyzer = analyzer ?? new IndexAnalyzer();
        }

        /// <summary>The terms the value is indexed under: the analyzer's tokens, or the whole value for a keyed field.</summary>
        public IList<string> Analyze()
        {
            var result = new List<string>();
            if (string.IsNullOrEmpty(Value))
                return result;
            if (!Analyzed)
            {
                result.Add(Value);
                return result;
            }
            using (var stream = _analyzer.GetTokenStream(Name, Value))
            {
                var term = stream.AddAttribute<ICharTermAttribute>();
                stream.Reset();
                while (stream.IncrementToken())
                    result.Add(term.ToString());
                stream.End();
            }
            return result;
        }

        public bool Analyzed => _field.IndexableFieldType.IsTokenized;

        public Analyzer Analyzer => _analyzer;

        public float Boost { get => _field.Boost; set => _field.Boost = value; }

        public string Name => _field.Name;

        public string Value { get => _field.GetStringValue(); set => _field.SetStringValue(value ?? string.Empty); }

        public bool Stored => _field.IndexableFieldType.IsStored;

        public Field UnderlyingField => _field;
    }
}
