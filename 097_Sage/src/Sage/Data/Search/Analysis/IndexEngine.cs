using System;
using System.Collections.Generic;
using System.Linq;

using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Analysis
{
    /// <summary>
    /// Case-insensitive tables of stop words and substitutions. Entries are lowercased on add, and
    /// lookups lowercase their input.
    /// </summary>
    public class IndexEngine : IIndexEngine
    {
        // Stores substitution pairs, by default 
        // common american abbreviation replacements.
        private readonly Dictionary<string, string> _substitutions = new Dictionary<string, string>();
        // Stores stop word table, attempts to normalize common words
        // that should be excluded from index analysis.
        private readonly HashSet<string> _stopWords = new HashSet<string>();

        // Maximum length stop word for better length searching.
        private int _maxStopLength;

        public IndexEngine() : this(null, null) { }
        public IndexEngine(IEnumerable<string> stopWords) : this(stopWords, null) { }
        public IndexEngine(IEnumerable<KeyValuePair<string, string>> substitutionPairs) : this(null, substitutionPairs) { }

        public IndexEngine(IEnumerable<string> stopWords, IEnumerable<KeyValuePair<string, string>> substitutionPairs)
        {
            // Stop words load before substitutions. A duplicate substitution key throws
            // ArgumentException out of the constructor.
            AddStopWords(stopWords);
            AddSubstitutions(substitutionPairs);
        }

        #region IIndexAnalysis Members

        /// <summary>
        /// Adds a single unique stop word to analysis engine stop word table.
        /// </summary>
        /// <param name="stopWord">Stop word to include in index analysis.</param>
        public void AddStopWord(string stopWord)
        {
            if(string.IsNullOrEmpty(stopWord)) 
                return;

            // The longest stop word lets IsStopWord reject longer words without a set lookup. With
            // IndexUtils.StopWords it is 5.
            _maxStopLength = Math.Max(stopWord.Length, _maxStopLength);
            _stopWords.Add(stopWord.ToLower());
        }

        /// <summary>
        /// Adds list of unique words to index analysis engine for token substitution.
        /// </summary>
        /// <param name="stopWords">List or array of unique stop words to include in index analysis.</param>
        public void AddStopWords(IEnumerable<string> stopWords)
        {
            if (stopWords == null) return;
            foreach (var stopWord in stopWords)
            {
                AddStopWord(stopWord);
            }
        }

        /// <summary>
        /// Adds a single token/value pair to substitution index analysis token stream.
        /// </summary>
        /// <param name="from">Token to substitute in index analysis.</param>
        /// <param name="to">Substitute value for specified token.</param>
        public void AddSubstitution(string from, string to)
        {
            // Dictionary.Add throws ArgumentException for a key already present. A null from or to
            // throws from ToLower.
            _substitutions.Add(from.ToLower(), to.ToLower());
        }

        /// <summary>
        /// Adds a single token/value pair substitution to index analysis token stream.
        /// </summary>
        /// <param name="substitutePair">Key/value pair of to use in analysis.</param>
        public void AddSubstitution(KeyValuePair<string, string> substitutePair)
        {
            // Same rule: a duplicate key throws, and a null key or value throws from ToLower.
            _substitutions.Add(substitutePair.Key.ToLower(), substitutePair.Value.ToLower());
        }

        /// <summary>
        /// Adds list of token/value-pair substitution to index analysis.
        /// </summary>
        /// <param name="substitutePairs">List or array of token/value pairs to use in analysis.</param>
        public void AddSubstitutions(IEnumerable<KeyValuePair<string, string>> substitutePairs)
        {
            if (substitutePairs == null) return;
            foreach (var subPair in substitutePairs)
            {
                AddSubstitution(subPair);
            }
        }

        /// <summary>
        /// Gets substitution string for specified token string, otherwise null if token not found.
        /// </summary>
        /// <param name="value">Value to retrieve substitution value.</param>
        /// <returns>Returns substition value or null if token not found.</returns>
        public string GetSubstitution(string value)
        {
            string substitutePair;

            // A null value throws from ToLower. A miss returns null, which IndexFilter treats as
            // no substitution.
            return _substitutions.TryGetValue(value.ToLower(), out substitutePair) ? substitutePair : null;
        }

        /// <summary>
        /// Determines if specified word is common stop word.
        /// </summary>
        /// <param name="word">Word to examine and locate in stop word table.</param>
        /// <returns>Returns true if word is common stop word, false otherwise.</returns>
        public bool IsStopWord(string word)
        {
            // A null word throws here, while an empty word returns false.
            var lower = word.ToLower();

            return (!string.IsNullOrEmpty(lower)
                && _stopWords.Count > 0
                && lower.Length <= _maxStopLength
                && _stopWords.Contains(lower));
        }

        /// <summary>
        /// Resets index analysis table of stop words and substitution pairs.
        /// </summary>
        public void ResetAll()
        {
            _stopWords.Clear();
            _substitutions.Clear();
        }

        /// <summary>
        /// Removes substitution from analysis substitution table.
        /// </summary>
        /// <param name="from">String to remove from substitute table.</param>
        /// <returns>True if substitution removed, false otherwise.</returns>
        public bool RemoveSubstitution(string @from)
        {
            if (string.IsNullOrEmpty(@from)) return false;

            var key = @from.ToLower();
            return _substitutions.ContainsKey(key) && _substitutions.Remove(key);
        }

        /// <summary>
        /// Removes stop word from analysis table.
        /// </summary>
        /// <param name="word">Stop word to remove from table.</param>
        /// <returns>True if word was removed, false otherwise.</returns>
        public bool RemoveStopWord(string word)
        {
            if (string.IsNullOrEmpty(word)) return false;

            var lower = word.ToLower();
            return _stopWords.Contains(lower) && _stopWords.Remove(lower);
         }

        /// <summary>
        /// Gets underlying list of index analysis substitution strings.
        /// </summary>
        public IList<string> Substitutions
        {
            // Returns a copy of the keys, so changing the list does not change the engine.
            get { return _substitutions.Keys.ToList(); }
        }

        /// <summary>
        /// Gets underlying list of index analysis stop words.
        /// </summary>
        public IList<string> StopWords
        {
            // Also a copy, detached from the engine's set.
            get { return _stopWords.ToList(); }
        }

        #endregion
    }
}
