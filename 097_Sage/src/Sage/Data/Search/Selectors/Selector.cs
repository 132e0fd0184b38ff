using Lucene.Net.Search;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Selectors
{
    /// <summary>What to select from an index: terms and a range that must both match, a sort and a limit (0 for all).</summary>
    public sealed class Selector : ISelector
    {
        public void Clear()
        {
            Terms.Clear();
            Range.Clear();
            Sort.Clear();
            Limit = 0;
        }

        public bool Empty => Terms.Empty && Range.Empty;

        public int Limit { get; set; }

        public Query Query
        {
            get
            {
                if (Range.Empty)
                    return Terms.Query;
                if (Terms.Empty)
                    return Range.Query;
                return new BooleanQuery { { Terms.Query, Occur.MUST }, { Range.Query, Occur.MUST } };
            }
        }

        public ISelectorRange Range { get; } = new SelectorRange();

        public ISelectorSort Sort { get; } = new SelectorSort();

        public ISelectorTerms Terms { get; } = new SelectorTerms();
    }
}
