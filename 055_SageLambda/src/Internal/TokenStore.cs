using Sage.Lambda.Enumerations;
using System.Collections.Generic;
using System.Linq;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// Forward-only cursor over a token list plus the source text it came from; sub-stores share
    /// the source text so raw substrings still map to the original positions.
    /// </summary>
    public class TokenStore
    {
        #region TokenStore Implementation

        /// <summary>
        /// start is the character offset of this store's first token in expressionString, kept so
        /// errors and sub-stores report positions in the full text.
        /// </summary>
        internal TokenStore(string expressionString, List<Token> tokenList, int start)
        {
            _originalString = expressionString;
            _tokenList = tokenList;
            _start = start;
        }

        #endregion

        #region Parse

        /// <summary>
        /// Returns the main store and hands back the separate declared store through declaredStore.
        /// </summary>
        public static TokenStore Parse(string expressionString, IEnumerable<string> defines, out TokenStore declaredStore)
        {
            ParseState state = new ParseState(expressionString);
            return state.Parse(defines, out declaredStore);
        }

        #endregion

        #region Public Members

        /// <summary>
        /// The index may rest at Count, one past the last token, where Current reads null; it never
        /// goes further.
        /// </summary>
        public Token Next()
        {
            // Do not allow index to advance out of range.
            if (_index < _tokenList.Count)
            {
                _index++;
            }

            return Current;
        }

        public Token Previous()
        {
            // Do not allow index to advance out of range.
            if (_index > 0)
            {
                _index--;
            }

            return Current;
        }

        /// <summary>
        /// Returns null instead of throwing when the offset falls outside the list, so callers can
        /// peek past either end.
        /// </summary>
        public Token PeekToken(int offsetIdx)
        {
            return ((_index + offsetIdx < 0) || (_index + offsetIdx >= _tokenList.Count))
                ? null
                : _tokenList[_index + offsetIdx];
        }

        public string PeekTokenValue(int offsetIdx)
        {
            var token = PeekToken(offsetIdx);
            return token?.Value;
        }

        /// <summary>
        /// Looks ahead without moving the cursor. From "(" it counts nested parens; reaching a ")"
        /// that drops the count below 2 ends the scan one token past that paren, which must be
        /// "=&gt;" for a lambda. Example: "(a, (b)) =&gt;" counts 1,2,1 and stops on "=&gt;".
        /// </summary>
        public bool PeekLambda()
        {
            if (string.IsNullOrEmpty(CurrentValue) || !CurrentValue.Equals("("))
            {
                return false;
            }

            int openCount = 1, i = _index;
            Token token;

            // Run ahead, and add up the number of parens until we reach the closing parenthesis.
            while (i + 1 < _tokenList.Count)
            {
                token = _tokenList[++i];
                if (token.Op != null)
                {
                    if (token.Value.Equals("("))
                    {
                        openCount++;
                    }
                    else if (token.Value.Equals(")") && --openCount < 2)
                    {
                        // Step onto the token after the closing paren so the "=>" check reads it.
                        i++;

                        break;
                    }
                }
            }

            // A lambda declaration will follow (expr) when it is followed with "=>" otherwise, treat
            // it as a normal statement.
            return openCount < 2 && i < _tokenList.Count && _tokenList[i].Value == "=>";
        }

        public void Reset()
        {
            _index = 0;
        }

        /// <summary>
        /// Consumes the current token only on an exact ordinal match; a null CurrentValue matches
        /// only a null value.
        /// </summary>
        public bool Skip(string value)
        {
            if (string.Equals(CurrentValue, value))
            {
                Next();
                return true;
            }

            return false;
        }

        /// <summary>
        /// Collects tokens from the current "(" up to the ")" or "}" that closes it once "=&gt;"
        /// has been seen, and leaves the cursor past that closer. If the current token is not "(",
        /// an empty store is returned and the cursor does not move.
        /// </summary>
        public TokenStore GetLambda()
        {
            List<Token> tokens = new List<Token>();
            bool isLambda = false;
            Token prevToken = Current;
            int optCount = 1, startPos = 0;

            if (prevToken?.Value?.Equals("(") == false)
            {
                return new TokenStore(_originalString, tokens, prevToken?.StartPos ?? 0);
            }

            // Keeps the opening paren in the result unless a second "(" follows straight after it.
            if (PeekToken(1)?.Value?.Equals("(") == false)
            {
                tokens.Add(prevToken);
            }

            _index++;
            while (_index < _tokenList.Count)
            {
                Token token = _tokenList[_index];
                if (token.Op != null)
                {
                    // Parens and braces share one counter, so "(x => { ... })" nests correctly
                    // across both.
                    if (token.Value.Equals("(") || token.Value.Equals("{"))
                    {
                        optCount++;
                    }
                    else if (token.Value.Equals(")") || token.Value.Equals("}"))
                    {
                        optCount--;
                        // A closer only ends the scan after "=>"; before that the count can reach
                        // zero or below and the loop keeps going.
                        if (optCount == 0 && isLambda)
                        {
                            if (token.Value.Equals("}"))
                            {
                                // We need to include this closing operator, since it is the end of a block.
                                tokens.Add(token);
                            }

                            break;
                        }
                    }
                    else if (token.Value == "=>")
                    {
                        isLambda = true;
                    }
                }

                tokens.Add(token);
                _index++;
            }

            // Throws ParserException naming the opening token when the input ends before its
            // closer.
            Parser.Assert(optCount == 0, $"Expecting closing operator for operator '{prevToken.Value}'.", prevToken, "GetLambda");

            // Advance index end of wrapped expression.
            _index++;

            startPos = tokens.FirstOrDefault()?.StartPos ?? prevToken?.StartPos ?? 0;
            return new TokenStore(_originalString, tokens, startPos);
        }

        /// <summary>
        /// Returns the tokens strictly between the current opener and its matching closer, then
        /// moves past the closer. Only the same opener kind is counted, so "(" inside "[...]" is
        /// not tracked.
        /// </summary>
        public TokenStore GetUntilOperatorClose()
        {
            List<Token> tokens = new List<Token>();
            Token prevToken = Current;
            string openOperator = Current?.Value ?? string.Empty;
            int optCount = 1;

            Parser.Assert(_closures.ContainsKey(openOperator), $"Expecting a valid opening operator '{openOperator}'.", prevToken, "GetUntilOperatorClose");

            string closeOperator = _closures[openOperator];

            // Advance past opening operator.
            _index++;

            while (_index < _tokenList.Count)
            {
                Token token = _tokenList[_index];
                if (token.Op != null)
                {
                    if (string.Equals(openOperator, token.Value))
                    {
                        optCount++;
                    }
                    else if (string.Equals(closeOperator, token.Value))
                    {
                        optCount--;
                    }
                    // deal with nested templates in a form of Types like List<Dictionary<String, List<Int32>>>
                    else if (closeOperator.Equals(">") && token.Value.Equals(">>") && optCount >= 2)
                    {
                        optCount -= 2;
                        // The first ">" is kept as content and the second becomes the token
                        // checked for zero below; if the count hits zero that second ">" is the
                        // closer and is dropped.
                        tokens.Add(new Token(token.StartPos, TokenType.Operator, Operator.SystemOperators[">"], ">"));
                        token = new Token(token.StartPos + 1, TokenType.Operator, Operator.SystemOperators[">"], ">");
                    }

                    if (optCount == 0)
                    {
                        break;
                    }
                }
                    
                tokens.Add(token);
                _index++;
            }

            Parser.Assert(optCount == 0, $"Expecting closing operator for operator '{openOperator}'.", prevToken, "GetUntilOperatorClose");

            // Advance past closing operator.
            _index++;

            int startPos = tokens.FirstOrDefault()?.StartPos ?? prevToken?.StartPos ?? 0;
            return new TokenStore(_originalString, tokens, startPos);
        }

        /// <summary>
        /// Gets or sets the token at the current position.
        /// </summary>
        public Token Current
        {
            get { return (_index < _tokenList.Count) ? _tokenList[_index] : null; }
            // Writing at or past the end appends instead of replacing, so the list grows by one.
            set
            {
                if (_index >= _tokenList.Count)
                {
                    _tokenList.Add(value);
                }
                else
                {
                    _tokenList[_index] = value;
                }
            }
        }

        public string CurrentValue
        {
            get { return (_index < _tokenList.Count) ? _tokenList[_index].Value : null; }
        }

        /// <summary>
        /// Source text from the current token through the last token of this store, sliced from the
        /// original string by stored positions.
        /// </summary>
        public string CurrentString
        {
            get
            {
                Token firstToken = Current;
                Token lastToken = _tokenList.LastOrDefault();

                if (firstToken == null || lastToken == null)
                {
                    return "";
                }

                if (firstToken == lastToken)
                {
                    return _originalString.Substring(firstToken.StartPos, firstToken.Value.Length);
                }
                else
                {
                    return _originalString.Substring(firstToken.StartPos, lastToken.StartPos + lastToken.Value.Length - firstToken.StartPos);
                }
            }
        }

        /// <summary>
        /// Source text spanned by the whole store, whatever the cursor position; empty when the
        /// store holds no tokens.
        /// </summary>
        public string RawString
        {
            get
            {
                Token firstToken = _tokenList.FirstOrDefault();
                Token lastToken = _tokenList.LastOrDefault();

                if (firstToken == null || lastToken == null)
                {
                    return "";
                }

                return firstToken == lastToken
                    ? _originalString.Substring(firstToken.StartPos, firstToken.Value.Length)
                    : _originalString.Substring(firstToken.StartPos,
                        lastToken.StartPos + lastToken.Value.Length - firstToken.StartPos);
            }
        }

        public int Start
        {
            get
            {
                return _start;
            }
        }

        #endregion

        #region Private Members

        /// <summary>
        /// Openers accepted by GetUntilOperatorClose and the closer that ends each.
        /// </summary>
        private static readonly Dictionary<string, string> _closures = new Dictionary<string, string>()
        {
            { "<", ">"},
            { "{", "}"},
            { "[", "]"},
            { "(", ")"},
        };

        private readonly List<Token> _tokenList;

        private readonly string _originalString;

        private readonly int _start;

        private int _index;

        #endregion
    }
}
