using System.Collections.Generic;

namespace Sage.Data.Search.Interfaces
{
    /// <summary>
    /// Stop word and substitution tables used by IndexFilter. IndexFilter treats a null or empty
    /// GetSubstitution result as no substitution, and checks IsStopWord before GetSubstitution, so
    /// a word in both tables is dropped. In IndexEngine all entries are lowercased, adding an
    /// existing substitution key throws ArgumentException, a null argument to the lookups throws,
    /// and Substitutions and StopWords return copies.
    /// </summary>
    public interface IIndexEngine
    {
        /// <summary>
        /// Adds a single stop word to analysis engine used in token stream.
        /// </summary>
        /// <param name="stopWord">Stop word to add.</param>
        void AddStopWord(string stopWord);

        /// <summary>
        /// Adds a stop word list to analysis engine used in token stream.
        /// </summary>
        /// <param name="stopWords">List or array of stop words to add.</param>
        void AddStopWords(IEnumerable<string> stopWords);

        /// <summary>
        /// Adds single substitution string to analysis engine for text token stream.
        /// </summary>
        /// <param name="from">The string to be replaced.</param>
        /// <param name="to">The string used to replace.</param>
        void AddSubstitution(string from, string to);

        /// <summary>
        /// Adds single substitution pairs to analysis engine for token stream.
        /// </summary>
        /// <param name="substitutePair">Collection of strings for replacements.</param>
        void AddSubstitution(KeyValuePair<string, string> substitutePair);

        /// <summary>
        /// Removes substitution from analysis substitution table.
        /// </summary>
        /// <param name="from">String to remove from substitute table.</param>
        /// <returns>True if substitution removed, false otherwise.</returns>
        bool RemoveSubstitution(string @from);

        /// <summary>
        /// Adds substitution pairs to analysis engine for token stream.
        /// </summary>
        /// <param name="substitutePairs">List or array of string pairs for replacement.</param>
        void AddSubstitutions(IEnumerable<KeyValuePair<string, string>> substitutePairs);

        /// <summary>
        /// Gets a substitution string value if token not found.
        /// </summary>
        /// <param name="value">Value to parse for substitution pair.</param>
        /// <returns>Substitution value or null if not found.</returns>
        string GetSubstitution(string value);

        /// <summary>
        /// Determines if value string is found in in analysis stop word table.
        /// </summary>
        /// <param name="word">Stop word to search for in table.</param>
        /// <returns>True if stop word is found.</returns>
        bool IsStopWord(string word);

        /// <summary>
        /// Removes stop word from analysis table.
        /// </summary>
        /// <param name="word">Stop word to remove from table.</param>
        /// <returns>True if word was removed, false otherwise.</returns>
        bool RemoveStopWord(string word);

        /// <summary>
        /// Clears analysis engine tables for stop words and substitution arrays.
        /// </summary>
        void ResetAll();

        /// <summary>
        /// Gets underlying list of index analysis substitution strings.
        /// </summary>
        IList<string> Substitutions { get; }

        /// <summary>
        /// Gets underlying list of index analysis stop words.
        /// </summary>
        IList<string> StopWords { get; }
    }
}
