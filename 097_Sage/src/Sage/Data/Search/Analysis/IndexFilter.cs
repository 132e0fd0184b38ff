using Lucene.Net.Analysis;
using Lucene.Net.Analysis.TokenAttributes;
using Lucene.Net.Util;
using Sage.Data.Search.Interfaces;

namespace Sage.Data.Search.Analysis
{
    /// <summary>
    /// Trims trailing punctuation and drops tokens under two characters. Unless simple, it also
    /// drops stop words, applies substitutions and rewrites phone numbers to ten digits.
    /// </summary>
    public sealed class IndexFilter : TokenFilter
    {
        private readonly ICharTermAttribute _termAttr;
        private readonly Tokenizer _tokenizer;

        // last length of valid characters.
        private int _length;


        // phone number rewriting.
        private readonly char[] _phoneBuffer = new char[12];

        // Used for finding out phone number format.
        private static readonly byte[] _phonePattern = { 
                            1, 1, 1, 0, 
                            1, 1, 1, 0,
                            1, 1, 1, 1 };

        // engine object for stop words and filter substitution.
        private readonly IIndexEngine _engine;
        // specifies simple or advanced index filtering.
        private readonly bool _simple;

        public IndexFilter(TokenStream input, IIndexEngine engine, bool simple)
            : base(input)
        {
            // Required even in simple mode, because TrimPunctuation still uses it for initials.
            _engine = engine ?? throw new System.ArgumentNullException("engine");
            _simple = simple;
            // Null when input is not a Tokenizer. IndexAnalyzer always passes an IndexTokenizer.
            _tokenizer = input as Tokenizer;
            _termAttr = AddAttribute<ICharTermAttribute>();
        }

        /// <summary>
        /// Trims punctuation from suffix of token stream buffer and
        /// attempts to pre-substitute single letter tokens that may
        /// represent initials.
        /// </summary>
        private void TrimPunctuation()
        {
            // We run from the rear end of the buffer so long as the
            // character is deemed punctuation and shorten the length
            // accordingly to address "trailing" punctuation.
            var length = _length = _termAttr.Length;
            var value = _termAttr.Buffer;

            // Check for a single initial pattern with suffix punctuation.
            if (length == 2 && value[1] == '.' && char.IsLetter(value[0]))
            {
                // "n." becomes "north". An initial with no substitution, like "j.", is cut to "j"
                // and later dropped as too short.
                var sub = _engine.GetSubstitution(new string(value, 0, 1));
                if (string.IsNullOrEmpty(sub))
                {
                    _length = 1;
                    _termAttr.SetLength(_length);
                }
                else
                {
                    _length = sub.Length;
                    _termAttr.SetEmpty().Append(sub);
                }
                return;
            }
            else
            {
                // Remove trailing punctuation.
                while (length > 0 && char.IsPunctuation(value[length - 1]))
                {
                    // "smith," becomes "smith". A token made only of punctuation shrinks to 0 and
                    // is dropped.
                    --length;
                }
            }

            // Nothing to change if length unchanged.
            if (length == _length)
            {
                return;
            }

            // Punctuation was trimmed from buffer so update token length.
            _length = length;
            _termAttr.SetLength(_length);
        }

        /// <summary>
        /// Determines if character buffer can represent a phone number.
        /// </summary>
        /// <param name="value">Value to examine.</param>
        /// <param name="length">Length of value buffer.</param>
        /// <returns>True if phone format pattern, false otherwise.</returns>
        private static bool IsPhoneNumber(char[] value, int length)
        {
            // Callers must keep length at 12 or below, the size of the pattern table.
            for (var index = 0; index < length; ++index)
            {
                if (!(_phonePattern[index] == 1
                    ? char.IsNumber(value[index])
                    : value[index] == '-'))
                {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Attempts to construct full phone number if complete pattern is found.
        /// </summary>
        /// <param name="buffer">Character buffer to examine.</param>
        /// <param name="length">Length of character buffer.</param>
        /// <returns>True if rewritten full phone number, false otherwise.</returns>
        private bool RewriteFullPhoneNumber(char[] buffer, int length)
        {
            // Not a phone number; can't go any further with normalization.
            if (length != 12 || !IsPhoneNumber(buffer, length))
            {
                return false;
            }

            // Seeded phone numbers show up as 555-555-5555; we
            // only want 5555555555, normalized for no punctuation.
            var subBuffer = new char[10];
            var index = 0;
            for (var element = 0; element < 12; ++element)
            {
                // Skip the punctuation character of 12 char phone number.
                switch (element)
                {
                    case 3:
                    case 7: continue;
                }
                subBuffer[index++] = buffer[element];
            }

            // Copy the sub-buffer to the token buffer and update the
            // length of the token to be 10.
            _length = 10;
            // _length must match the new term so later steps see 10 characters.
            _termAttr.CopyBuffer(subBuffer, 0, _length);

            return true;
        }

        /// <summary>
        /// Rewrites partial phone number pattern in buffer if valid phone number pattern.
        /// </summary>
        /// <param name="length">Length of character buffer.</param>
        private void RewritePhoneNumber(int length)
        {
            // Only handle 3 digit phone number patterns.
            if (length != 3)
            {
                return;
            }

            // Capture current buffer, and ensure set is validly numeric.
            var buffer = _termAttr.Buffer;
            for (var index = 0; index < 3; ++index)
            {
                if (!char.IsNumber(buffer[index])) return;
            }

            // Copy numeric content, in advance then examine the next token
            // to determine look-forward phone number pattern match.
            System.Array.Copy(buffer, _phoneBuffer, 3);
            // Saved so the three-digit term can be restored when the next token does not complete
            // a number.
            var state = CaptureState();

            // Check a look-ahead suffix pattern to determine phone number.
            if (m_input.IncrementToken() && _termAttr.Length == 8)
            {
                // Joins "800" with a following "123-4567" into "800-123-4567", which is then
                // reduced to "8001234567".
                _phoneBuffer[3] = '-';
                System.Array.Copy(_termAttr.Buffer, 0, _phoneBuffer, 4, 8);
                if (RewriteFullPhoneNumber(_phoneBuffer, 12))
                {
                    // On success the lookahead token, now holding the ten digits, is the token
                    // emitted.
                    return;
                }
            }
            // Makes the three-digit term the token to emit again.
            RestoreState(state);
        }

        /// <summary>
        /// Checks the current term to see if it has a known substitution.
        /// </summary>
        /// <param name="term">Term string to examine for substitution.</param>
        /// <returns>True if term has substitution, false otherwise.</returns>
        private bool PerformSubstitution(string term)
        {
            var substitution = _engine.GetSubstitution(term);
            if (string.IsNullOrEmpty(substitution))
            {
                return false;
            }

            // We found an entry in the substitution table.
            _length = substitution.Length;
            _termAttr.SetEmpty().Append(substitution);

            return true;
        }

        public override bool IncrementToken()
        {
            // Consume list of reusable tokens.
            while (m_input.IncrementToken())
            {
                // Trimming comes first so the length and class checks see the term without
                // trailing punctuation.
                TrimPunctuation();

                // Ignore anything less than 2-characters.
                if (_length < 2)
                {
                    // Skips one-character tokens, including initials with no substitution.
                    continue;
                }

                // Early test for simple filtering.
                if (_simple)
                {
                    // Simple mode stops here: no stop words, substitutions or phone handling.
                    return true;
                }

                // Retest length for possibility of invalidation.
                var buffer = _termAttr.Buffer;
                // Uses _length rather than the buffer size, since trimming or substitution may
                // have changed the term.
                var wordClass = IndexWordClass.Examine(buffer, _length);
                var keyword = new string(buffer, 0, _length);

                switch (wordClass)
                {
                    case WordClass.Alpha:
                    {
                        // Locate in stop word table.
                        if (_engine.IsStopWord(keyword))
                        {
                            // Stop words are checked before substitution, so a word in both tables
                            // is dropped.
                            continue;
                        }

                        // Locate in subsitution table.
                        PerformSubstitution(keyword);
                        break;
                    }
                    case WordClass.Mixed:
                    {
                        if (_length == 12)
                        {
                            // Only the dashed 12-character form is rewritten. Other mixed tokens
                            // pass unchanged.
                            RewriteFullPhoneNumber(_termAttr.Buffer, 12);
                        }
                        break;
                    }
                    case WordClass.Numeric:
                    {
                        // Rewrite possible phone number pattern.
                        if (_length == 3)
                        {
                            // Three digits may start a split number: "(800) 123-4567" tokenizes as
                            // "800" then "123-4567".
                            RewritePhoneNumber(_length);
                        }
                        break;
                    }
                }
                return true;
            }
            return false;
        }

        public Tokenizer FilterTokenizer { get { return _tokenizer; } }
    }
}
