/*
 * Turns an expression string into tokens with a character-by-character state machine. ParseNext
 * calls the handler chosen by the current token type, then always moves _index forward one
 * character; each handler either lets the current token grow or emits it and picks the state for
 * the next one. Tokens collect in _tokenList, and the tokens written before the first "=>" are
 * moved aside into _declaredList. Runs of operator characters are split afterwards by
 * ParseOperatorTokens, and string escapes and interpolation holes are rewritten into plain tokens.
 * Parse drives the loop, flushes the last token, runs PreProcessor when a '#' directive was seen,
 * and marks the state so a later call resets first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;

using Sage.Lambda.Enumerations;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// The parse state.
    /// </summary>
    /// <seealso cref="Sage.Lambda.Parser"/>
    public class ParseState
    {
        /// <summary>
        /// Parses the operator tokens.
        /// </summary>
        private static void ParseOperatorTokens(int startPos, string operatorString, ref List<Token> list, ref List<Token> declaredList)
        {
            // Splits a run of operator characters into operators by longest match against
            // Operator.SystemOperators. For a run "ab" where only "a" and "b" are keys, "ab"
            // fails, then "a" matches at index 0, then the rest "b" is tried. Because list and
            // declaredList are passed by ref, reassigning them here replaces the caller's fields.
            var index = 0;
            var length = operatorString.Length;
            var lastTok = list.LastOrDefault();
            // An operator is read in its unary form when nothing precedes it or the previous token
            // is an operator not of type Close; a previous token without an operator, such as an
            // identifier or number, makes it binary.
            var lastOperatorInvalid = lastTok == null || (lastTok.Op != null && lastTok.Op.OpType != OperatorType.Close);

            while (length > 0)
            {
                var s = operatorString.Substring(index, length);
                // The unary form is the key with "U" appended; it is tried first and the plain key
                // is the fallback, so a prefix with neither key yields null.
                var op = lastOperatorInvalid && Operator.SystemOperators.ContainsKey(s + "U") ? Operator.SystemOperators[s + "U"] : (Operator.SystemOperators.ContainsKey(s) ? Operator.SystemOperators[s] : null);

                if (op == null)
                {
                    // No key matches this prefix, so one character is dropped from its end and the
                    // shorter prefix is tried.
                    --length;
                    continue;
                }

                // The position is the run's start plus the offset of this match, so each operator
                // keeps its own place in the text.
                var newTok = new Token(startPos + index, TokenType.Operator, op, s);

                // The first "=>" is not kept as a token: everything gathered so far becomes the
                // declared list and a fresh list collects what follows. A later "=>" falls through
                // to the plain add below. A "." right after a "?" token merges with it into one
                // "?." token placed at the dot.
                if (newTok.Value == "=>" && declaredList == null)
                {
                    declaredList = list;
                    list = new List<Token>();
                }
                else if (list.Count > 0 && newTok.Value.Equals(".") && list[list.Count - 1].Value.Equals("?"))
                    list[list.Count - 1] = new Token(newTok.StartPos, TokenType.Operator, Operator.SystemOperators["?."], "?.");
                else if (list.Count > 0 && newTok.Value.Equals("[") && list[list.Count - 1].Value.Equals("?"))
                {
                    // A "[" after "?" turns the "?" token into one that carries the "[" operator
                    // while keeping the text "?", and the "[" token is still added after it.
                    list[list.Count - 1] = new Token(newTok.StartPos, TokenType.Operator, Operator.SystemOperators["["], "?");
                    list.Add(newTok);
                }
                else
                    list.Add(newTok);

                // After a match, scanning resumes right after it with the whole remaining length,
                // so the next operator is again the longest possible match.
                index += length;
                length = operatorString.Length - index;

                // The next operator is read as unary unless this one was a Close operator.
                lastOperatorInvalid = op?.OpType != OperatorType.Close;
            }

            // The loop ends with length at zero; characters from index on matched no key at any
            // length, and unless none are left they are added as one Unknown operator token.
            if (length != 0 || index >= operatorString.Length) return;

            list.Add(new Token(startPos + index, TokenType.Operator, new Operator(OperatorType.Unknown, 0), (operatorString.Substring(index))));
        }

        /// <summary>
        /// Determines whether the char is a identifier character '_', a-z, or A-Z.
        /// </summary>
        /// <param name="c">
        /// The char to check.
        /// </param>
        /// <returns>
        /// True if the char is a identifier character, false otherwise.
        /// </returns>
        private static bool IsIdentChar(char c) => c == '_' || (c > '@' && c < ('[')) || (c > '`' && c < ('{'));

        /// <summary>
        /// Determines whether the char is a digit 0-9.
        /// </summary>
        /// <param name="c">
        /// The char to check.
        /// </param>
        /// <returns>
        /// True if the char is a digit, false otherwise.
        /// </returns>
        private static bool IsDigitChar(char c) => c > '/' && c < ':';

        /// <summary>
        /// Determines whether the char is a hex digit 0-9 or a-f or A-F.
        /// </summary>
        /// <param name="c">
        /// The char to check.
        /// </param>
        /// <returns>
        /// True if the char is a hex digit, false otherwise.
        /// </returns>
        private static bool IsHexChar(char c) => IsDigitChar(c) || c > '@' && c < 'G' || c > '`' && c < 'g';

        /// <summary>
        /// A null string is scanned as empty. The handler table is built once per instance, and
        /// _length is fixed with the text.
        /// </summary>
        public ParseState(string expressionString)
        {
            _expression = expressionString ?? string.Empty;
            _length = _expression.Length;
            _parseTokenActions = CreateParseActions();
        }

        /// <summary>
        /// Scans the whole text and returns the main tokens; declaredStore receives the tokens
        /// before "=&gt;", or null when there were none. defines is handed to PreProcessor only if
        /// a directive was found.
        /// </summary>
        public TokenStore Parse(IEnumerable<string> defines, out TokenStore declaredStore)
        {
            // A second call on the same instance starts from a cleared state instead of appending
            // to the previous tokens.
            if (_needReset)
                Reset();

            try
            {
                while (!Eof) ParseNext();

                if (_tokenType == TokenType.CommentBlock || _tokenType == TokenType.Text)
                    throw new ApplicationException("Unexpected end of the expression.");

                // The last token has no trailing character to end it, so it is emitted here from
                // StartPos to the end of the text. An identifier or integer is ended by its own
                // handler, which reads the end as '\0', so keywords and hex or binary literals
                // are taken as they are anywhere else.
                if (_tokenType != TokenType.None && _tokenType != TokenType.Comment)
                {
                    if (_tokenType == TokenType.Operator)
                        ParseOperatorTokens(StartPos, _expression.Substring(StartPos, _length - StartPos), ref _tokenList, ref _declaredList);
                    else if (_tokenType == TokenType.Identifier || _tokenType == TokenType.Int)
                        _parseTokenActions[(int)_tokenType]();
                    else
                        _tokenList.Add(new Token(StartPos, _tokenType, null, _expression.Substring(StartPos, _length - StartPos)));
                }

                // The declared store starts at the first declared token's position.
                declaredStore = _declaredList != null && _declaredList.Count > 0 ? new TokenStore(_expression, _declaredList, _declaredList.FirstOrDefault()?.StartPos ?? 0) : null;

                // The preprocessor replaces the token list with its filtered result.
                if (_needPreProcessor)
                {
                    var preProcessor = new PreProcessor(_tokenList, defines);
                    _tokenList = preProcessor.Execute();
                }

                // The returned store starts at the first remaining token, or at 0 when no tokens
                // are left, as for empty input.
                var startPos = _tokenList.FirstOrDefault()?.StartPos ?? 0;

                return new TokenStore(_expression, _tokenList, startPos);
            }
            finally
            {
                // Set even when scanning throws, so the next Parse always resets first.
                _needReset = true;
            }
        }

        /// <summary>
        /// The reset.
        /// </summary>
        public void Reset()
        {
            // Clears the position, the text buffer, both token lists and the scanner state, and
            // sets the literal and preprocessor flags back to false, so the same text can be
            // scanned again.
            StartPos = 0;
            _textValue.Clear();
            _tokenList.Clear();
            _tokenType = TokenType.None;
            _declaredList = null;
            _startQuotation = '\"';
            _index = 0;
            _isHex = false;
            _isBin = false;
            _isExponent = false;
            _isVerbatim = false;
            _isInterpolated = false;
            _needPreProcessor = false;
            _needReset = false;
        }

        /// <summary>
        /// Gets the current character.
        /// </summary>
        public char CharPre => _index < _length ? _expression[_index] : '\0';

        /// <summary>
        /// Gets the next character.
        /// </summary>
        public char CharPost => _index + 1 < _length ? _expression[_index + 1] : '\0';

        /// <summary>
        /// Gets a value indicating whether we meet the end of the script.
        /// </summary>
        public bool Eof => _index >= _length;

        /// <summary>
        /// Gets the start position in the script.
        /// </summary>
        public int StartPos { get; private set; }

        /// <summary>
        /// Gets the token list.
        /// </summary>
        public List<Token> TokenList => _tokenList;

        /// <summary>
        /// Tokens that came before the first "=&gt;"; null until one is found.
        /// </summary>
        public List<Token> DeclaredList => _declaredList;

        /// <summary>
        /// The parse sub string.
        /// </summary>
        /// <returns>
        /// The <see cref="string"/>.
        /// </returns>
        private string ParseSubString() => _expression.Substring(StartPos, _index - StartPos);

        /// <summary>
        /// Rewrites an interpolation hole into concatenation: for $"a{x}b" the tokens become "a",
        /// "+", "(", x, ")", "+", "b". On '{' (start true) the text so far is emitted and the None
        /// state scans the embedded expression; on '}' the closing tokens are emitted and the Text
        /// state collects the rest of the literal.
        /// </summary>
        private void ParseInterpolatedExpression(bool start)
        {
            if (start)
            {
                // Building a token from _textValue clears the builder, so the next text segment
                // starts empty.
                _tokenList.Add(new Token(StartPos, TokenType.Text, null, _textValue));
                _tokenList.Add(new Token(StartPos, TokenType.Operator, Operator.SystemOperators["+"], "+"));
                _tokenList.Add(new Token(StartPos, TokenType.Operator, Operator.SystemOperators["("], "("));
            }
            else
            {
                _tokenList.Add(new Token(_index, TokenType.Operator, Operator.SystemOperators[")"], ")"));
                _tokenList.Add(new Token(_index, TokenType.Operator, Operator.SystemOperators["+"], "+"));
            }

            _tokenType = start ? TokenType.None : TokenType.Text;
            // _isExpression tells ParseText that a closing quote inside the hole belongs to a
            // nested literal and does not end the interpolated string.
            _isExpression = start;
        }

        /// <summary>
        /// A line comment lasts until a line feed; the line feed itself is then skipped by
        /// ParseNext.
        /// </summary>
        private void ParseComment()
        {
            var charPre = CharPre;

            if (charPre != 10)
            {
                return;
            }

            _tokenType = TokenType.None;
        }

        private void ParseCommentBlock()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            if (charPre != '*' || charPost != '/') return;

            _index++;
            _tokenType = TokenType.None;
        }

        /// <summary>
        /// Handles the character after a backslash. Moving _index onto it here lets ParseNext's
        /// increment step past it.
        /// </summary>
        private void ParseEscapedChar(char c2)
        {
            _index++;

            switch (c2)
            {
                case '\'':
                    {
                        _textValue.Append('\'');
                        break;
                    }

                case '\"':
                    {
                        _textValue.Append('"');
                        break;
                    }

                case '\\':
                    {
                        _textValue.Append('\\');
                        break;
                    }

                case '0':
                    {
                        _textValue.Append('\0');
                        break;
                    }

                case ('a'):
                    {
                        _textValue.Append('\u0007');
                        break;
                    }

                case 'b':
                    {
                        _textValue.Append((char)8);
                        break;
                    }

                case 'f':
                    {
                        _textValue.Append((char)12);
                        break;
                    }

                case 'n':
                    {
                        _textValue.Append((char)10);
                        break;
                    }

                case 'r':
                    {
                        _textValue.Append((char)13);
                        break;
                    }

                case 't':
                    {
                        _textValue.Append((char)9);
                        break;
                    }

                case 'v':
                    {
                        _textValue.Append((char)11);
                        break;
                    }

                case 'U':
                case ('u'):
                case 'x':
                    {
                        var escapeCount = c2 == 'U' ? 8 : 4;

                        var count = 0;
                        for (var i = _index + 1; i < _index + 1 + escapeCount; i++)
                        {
                            if (c2 == 'x' && count > 0 && !IsHexChar(_expression[i]))
                                break;

                            // Text that ends before the required digits, or a non-hex character in
                            // their place, raises an error.
                            if (_length <= i)
                            {
                                throw new ApplicationException($"Expecting hexadecimal for operator '\\{c2}'");
                            }

                            if (IsHexChar(_expression[i]) == false)
                            {
                                throw new ApplicationException($"Expecting hexadecimal for operator '\\{c2}'");
                            }

                            count++;
                        }

                        // The digits are parsed as a base-16 number with the 0x prefix. For "\x4g"
                        // count is 1, the character with code 4 is appended, and _index moves past
                        // the single digit so the 'g' is read as text.
                        _textValue.Append((char)Convert.ToInt16($"0x{_expression.Substring(_index + 1, count)}", 16));

                        _index += count;
                        break;
                    }

                default:
                    {
                        // An unknown escape keeps the character and drops the backslash.
                        _textValue.Append(c2);
                        break;
                    }
            }
        }

        /// <summary>
        /// Characters of the text literal being read, after escape decoding.
        /// </summary>
        private readonly StringBuilder _textValue = new StringBuilder();
        private List<Token> _tokenList = new List<Token>();
        /// <summary>
        /// The quote character that opened the current literal and will close it.
        /// </summary>
        private char _startQuotation = '\"';

        /// <summary>
        /// Called for each character inside a text or char literal: handles escapes, doubled quotes
        /// in verbatim strings, interpolation holes and the closing quote, and otherwise appends
        /// the character.
        /// </summary>
        private void ParseText()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            if (!_isVerbatim && charPre == '\\')
            {
                ParseEscapedChar(charPost);
                return;
            }

            // In verbatim strings a doubled quote is one quote character; _index moves onto the
            // second so it is skipped.
            if (_isVerbatim && charPre == _startQuotation && charPost == _startQuotation)
            {
                _textValue.Append(charPre);
                _index++;
                return;
            }

            if (_isInterpolated && charPre == '{')
            {
                ParseInterpolatedExpression(true);
                return;
            }

            if (charPre == _startQuotation)
            {
                // A char literal must hold exactly one character after decoding; an empty '' is
                // stored as '\0'.
                if (charPre == '\'')
                {
                    if (_textValue.Length == 0)
                    {
                        _textValue.Append('\0');
                    }

                    if (_textValue.Length != 1)
                    {
                        throw new ApplicationException("Too many characters in character literal.");
                    }
                }

                // The token's StartPos is the position set when the literal began.
                _tokenList.Add(new Token(StartPos, charPre == '\'' ? TokenType.Char : TokenType.Text, null, _textValue));
                _tokenType = TokenType.None;
                _isVerbatim = false;

                // A closing quote ends the interpolated string only outside a hole; inside one it
                // closes a nested literal.
                if (_isInterpolated && !_isExpression) _isInterpolated = false;

                return;
            }

            _textValue.Append(charPre);
        }

        /// <summary>
        /// Continues a decimal, hex or binary integer. At its first non-number character it either
        /// turns the token into a Double or emits it and picks the next state from that character.
        /// </summary>
        private void ParseInt()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            // Hex digits count only after "0x", and underscores only after "0b".
            if (IsDigitChar(charPre) || (_isHex && IsHexChar(charPre)))
            {
                return;
            }

            if (charPre == '_' && _isBin)
            {
                return;
            }

            // In a decimal integer a '.' followed by a digit turns the token into a Double.
            if (charPre == '.' && !_isHex && !_isBin)
            {
                if (IsDigitChar(charPost))
                {
                    _tokenType = TokenType.Double;
                    return;
                }

                // Otherwise the '.' is member access: ParseIdentifier emits the number with the
                // Int type and starts an operator at the '.', so "1.ToString" gives "1", "." and
                // then the identifier.
                ParseIdentifier();
                return;
            }

            // An 'e' or 'E' in a decimal integer starts an exponent, and ParseDouble then accepts
            // a sign right after it.
            if (charPre == 'e' || charPre == 'E')
            {
                if (!_isHex && !_isBin)
                {
                    _tokenType = TokenType.Double;
                    _isExponent = true;
                    return;
                }
            }

            var s = ParseSubString();
            var n = s;

            // Hex and binary values are stored as decimal text; "0x1F" gives "31".
            // Convert.ToUInt64 accepts the "0x" prefix with base 16.
            if (_isHex)
            {
                n = Convert.ToUInt64(s, 16).ToString();
            }
            else if (_isBin)
            {
                // The "0b" prefix is cut and underscores removed first, so "0b1_01" gives "101"
                // and then "5".
                n = Convert.ToUInt64(s.Substring(2).Replace("_", ""), 2).ToString();
            }

            // Whitespace, control characters and the '\0' past the end finish the number with its
            // current type; the terminating character is not part of any token.
            if (charPre <= ' ')
            {
                _tokenList.Add(new Token(StartPos, _tokenType, null, n));
                _tokenType = TokenType.None;
            }
            else if (charPre == '/' && (charPost == '/' || charPost == '*'))
            {
                _tokenList.Add(new Token(StartPos, _tokenType, null, n));
                _tokenType = charPost == '*' ? TokenType.CommentBlock : TokenType.Comment;
                _index++;
            }
            else if ((charPre == 'U' || charPre == 'u') && !_isBin)
            {
                // "UL" gives a ULong token and a single "U" gives a UInt. The second suffix letter
                // is skipped here and the first is skipped by ParseNext.
                var isLong = charPost == 'L' || charPost == 'l';

                _tokenList.Add(new Token(StartPos, isLong ? TokenType.ULong : TokenType.UInt, null, n));
                _tokenType = TokenType.None;

                if (isLong)
                {
                    _index++;
                }
            }
            else if ((charPre == 'L' || charPre == 'l') && !_isBin)
            {
                // "L" alone is stored as Long, and "LU" as ULong.
                var isLong = charPost == 'U' || charPost == 'u';

                _tokenList.Add(new Token(StartPos, isLong ? TokenType.ULong : TokenType.Long, null, n));
                _tokenType = TokenType.None;

                if (isLong)
                {
                    _index++;
                }
            }
            else if (!_isHex && !_isBin && (charPre == 'F' || charPre == 'f'))
            {
                // F, D and M suffixes apply to decimal integers only; the value keeps the digits
                // without the suffix, and the suffix itself is skipped by ParseNext.
                _tokenList.Add(new Token(StartPos, TokenType.Float, null, ParseSubString()));
                _tokenType = TokenType.None;
            }
            else if (!_isHex && !_isBin && (charPre == 'D' || charPre == 'd'))
            {
                _tokenList.Add(new Token(StartPos, TokenType.Double, null, ParseSubString()));
                _tokenType = TokenType.None;
            }
            else if (!_isHex && !_isBin && (charPre == 'M' || charPre == 'm'))
            {
                _tokenList.Add(new Token(StartPos, TokenType.Decimal, null, ParseSubString()));
                _tokenType = TokenType.None;
            }
            else if (IsIdentChar(charPre))
            {
                // A letter right after the number starts an identifier at this character, which
                // stays in the new token because StartPos is set before ParseNext advances.
                _tokenList.Add(new Token(StartPos, _tokenType, null, n));
                StartPos = _index;
                _tokenType = TokenType.Identifier;
            }
            else
            {
                // Any other character starts an operator run, as in "1+2", where '+' begins the
                // run.
                _tokenList.Add(new Token(StartPos, _tokenType, null, n));
                StartPos = _index;
                _tokenType = TokenType.Operator;
            }

            // The hex and binary flags are cleared once the number has ended, and stay set while
            // it continues.
            _isHex = false;
            _isBin = false;
        }

        /// <summary>
        /// Continues a floating-point number through digits and its exponent, then emits it with a
        /// suffix type or its current type and picks the next state as ParseInt does.
        /// </summary>
        private void ParseDouble()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            // A sign is accepted only straight after 'e', and any digit or sign clears the flag:
            // "1e-5" accepts the '-', but "1e5-2" ends the number at '-'.
            if (IsDigitChar(charPre) || ((charPre == '-' || charPre == '+') && _isExponent))
            {
                _isExponent = false;
                return;
            }

            // An 'e' or 'E' after a digit starts the exponent, as in 1.5e3, and keeps the number
            // going.
            if ((charPre == 'e' || charPre == 'E') && IsDigitChar(_expression[_index - 1]))
            {
                _isExponent = true;
                return;
            }

            // The finally clears the exponent flag whenever the number ends, whichever branch ran.
            try
            {
                // A '.' followed by a letter or underscore is member access, as in "1.5.x":
                // ParseIdentifier emits "1.5" as a Double and starts the operator at the '.'.
                if (charPre == '.' && IsIdentChar(charPost))
                {
                    ParseIdentifier();
                }
                else if (charPre <= ' ')
                {
                    _tokenList.Add(new Token(StartPos, _tokenType, null, ParseSubString()));
                    _tokenType = TokenType.None;
                }
                else if (charPre == '/' && (charPost == '/' || charPost == '*'))
                {
                    _tokenList.Add(new Token(StartPos, _tokenType, null, ParseSubString()));
                    _tokenType = charPost == '/' ? TokenType.Comment : TokenType.CommentBlock;
                    _index++;
                }
                else
                {
                    // A type suffix ends the number and is skipped without becoming part of the
                    // value.
                    var tt = charPre switch
                    {
                        'F' or 'f' => TokenType.Float,
                        'D' or 'd' => TokenType.Double,
                        'M' or 'm' => TokenType.Decimal,
                        _ => TokenType.None
                    };

                    if (tt != TokenType.None)
                    {
                        _tokenList.Add(new Token(StartPos, tt, null, ParseSubString()));
                        _tokenType = TokenType.None;
                    }
                    else
                    {
                        if (IsIdentChar(charPre))
                        {
                            _tokenList.Add(new Token(StartPos, _tokenType, null, ParseSubString()));
                            StartPos = _index;
                            _tokenType = TokenType.Identifier;
                        }
                        else
                        {
                            _tokenList.Add(new Token(StartPos, _tokenType, null, ParseSubString()));
                            StartPos = _index;
                            _tokenType = TokenType.Operator;
                        }
                    }
                }

            }
            finally
            {
                _isExponent = false;
            }
        }

        /// <summary>
        /// Reads a directive name from '#' over letters and digits, checks it against
        /// Constants.PreProcessorDirectives, and flags that the token list must go through
        /// PreProcessor.
        /// </summary>
        private void ParsePreProcessor()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            if (IsDigitChar(charPre) || IsIdentChar(charPre))
            {
                return;
            }

            var s = ParseSubString();

            // The name checked includes the leading '#', since StartPos is at it.
            if (!Constants.PreProcessorDirectives.Contains(s))
            {
                throw new ApplicationException($"Invalid preprocessor directive: '{s}'.");
            }

            _needPreProcessor = true;
            _tokenList.Add(new Token(StartPos, _tokenType, null, s));

            if (charPre <= ' ')
            {
                _tokenType = TokenType.None;
            }
            else if (charPre == '/' && (charPost == '/' || charPost == '*'))
            {
                _tokenType = charPost == '*' ? TokenType.CommentBlock : TokenType.Comment;
                _index++;
            }
            else
            {
                _tokenType = TokenType.Operator;
            }

            StartPos = _index;
        }

        /// <summary>
        /// Ends an identifier at its first character that is neither a letter, digit nor
        /// underscore. ParseInt and ParseDouble also call it to end a number before a '.', in which
        /// case the token keeps the number's type.
        /// </summary>
        private void ParseIdentifier()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            if (IsDigitChar(charPre) || IsIdentChar(charPre))
            {
                return;
            }

            var s = ParseSubString();

            // Keywords are recognized only in full: "return" carries its operator, "true" and
            // "false" become Bool tokens and "null" becomes a Text token whose value is null.
            if (s == "return")
            {
                _tokenList.Add(new Token(StartPos, TokenType.Identifier, Operator.SystemOperators["return"], s));
            }
            else if (s == "true" || s == "false")
            {
                _tokenList.Add(new Token(StartPos, TokenType.Bool, null, s));
            }
            else if (s == "null")
            {
                _tokenList.Add(new Token(StartPos, TokenType.Text, null, (string)null));
            }
            else if (Constants.OperatorTokens.Contains(s))
            {
                // Words listed in Constants.OperatorTokens are split as operators instead of being
                // kept as identifiers.
                ParseOperatorTokens(StartPos, s, ref _tokenList, ref _declaredList);
            }
            else
            {
                _tokenList.Add(new Token(StartPos, _tokenType, null, s));
            }

            if (charPre <= ' ')
            {
                _tokenType = TokenType.None;
            }
            else if (charPre == '/' && (charPost == '/' || charPost == '*'))
            {
                _tokenType = charPost == '*' ? TokenType.CommentBlock : TokenType.Comment;
                _index++;
            }
            else if (charPre == '}' && _isInterpolated)
            {
                ParseInterpolatedExpression(false);
            }
            else if (charPre == '?' && charPost == '.')
            {
                // An identifier followed by "?." gets the "?." token here, placed at the '?', and
                // the '.' is skipped.
                _tokenList.Add(new Token(_index, TokenType.Operator, Operator.SystemOperators["?."], "?."));
                _tokenType = TokenType.None;
                _index++;
            }
            else
            {
                _tokenType = TokenType.Operator;
            }

            // The character that ended the identifier becomes the start of whatever comes next.
            StartPos = _index;
        }

        /// <summary>
        /// Extends an operator run until a character that begins something else; then the run so
        /// far is split by ParseOperatorTokens and the new state starts at the current character. A
        /// character matching none of the branches joins the run.
        /// </summary>
        private void ParseOperator()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            if (charPre <= ' ')
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                _tokenType = TokenType.None;
            }
            else if (charPre == '}' && _isInterpolated)
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                ParseInterpolatedExpression(false);
            }
            else if (charPre == '/' && (charPost == '/' || charPost == '*'))
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                _tokenType = charPost == '*' ? TokenType.CommentBlock : TokenType.Comment;
                _index++;
            }
            else if ((charPre == '0' && (charPost == 'X' || charPost == 'x' || charPost == 'b')))
            {
                // For "0x" or "0b" the number starts at the '0' and the marker letter is skipped
                // here.
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                StartPos = _index;
                _isHex = charPost != 'b';
                _isBin = charPost == 'b';
                _tokenType = TokenType.Int;
                _index++;
            }
            else if (IsDigitChar(charPre))
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                StartPos = _index;
                _tokenType = TokenType.Int;
            }
            else if ((charPre == '@' && charPost == '\"') || (charPre == '$' && charPost == '\"'))
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                // For @" and $" StartPos is set at the quote and the quote is skipped;
                // _startQuotation is the quote that will close the literal.
                StartPos = ++_index;
                _tokenType = TokenType.Text;
                _startQuotation = charPost;
                _isVerbatim = charPre == '@';
                _isInterpolated = charPre == '$';
            }
            else if (charPre == '\"' || charPre == '\'')
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                StartPos = _index;
                _tokenType = TokenType.Text;
                _startQuotation = charPre;
            }
            else if (charPre == '.' && IsIdentChar(charPost))
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                StartPos = _index;

                // The kind of operator just emitted decides what a '.' before a letter starts; a
                // last token without an operator counts as Open.
                var lastTok = _tokenList.Count > 0 && _tokenList[_tokenList.Count - 1].Op != null ? _tokenList[_tokenList.Count - 1].Op.OpType : OperatorType.Open;

                // After a Close or Conditional operator the '.' starts another operator; otherwise
                // it starts a Double.
                _tokenType = lastTok == OperatorType.Close || lastTok == OperatorType.Conditional ? TokenType.Operator : TokenType.Double;
            }
            else if (IsIdentChar(charPre))
            {
                ParseOperatorTokens(StartPos, ParseSubString(), ref _tokenList, ref _declaredList);
                StartPos = _index;
                _tokenType = TokenType.Identifier;
            }
        }

        /// <summary>
        /// Chooses the state for the first character of a new token after skipping whitespace and
        /// control characters.
        /// </summary>
        private void ParseNone()
        {
            var charPre = CharPre;
            var charPost = CharPost;

            if (charPre <= ' ')
            {
                return;
            }

            // Every new token begins at this character.
            StartPos = _index;

            if (charPre == '/' && (charPost == '/' || charPost == '*'))
            {
                _index++;
                _tokenType = charPost == '*' ? TokenType.CommentBlock : TokenType.Comment;
                return;
            }

            // A '@' before either quote starts a verbatim literal; the quote is skipped and
            // becomes the closing character.
            if (charPre == '@' && (charPost == '"' || charPost == '\''))
            {
                _index++;
                _startQuotation = charPost;
                _tokenType = TokenType.Text;
                _isVerbatim = true;
                return;
            }

            // $" starts an interpolated string with escapes enabled and no hole open.
            if (charPre == '$' && charPost == '"')
            {
                _index++;
                _startQuotation = charPost;
                _tokenType = TokenType.Text;
                _isVerbatim = false;
                _isInterpolated = true;
                _isExpression = false;
                return;
            }

            if (charPre == '}' && _isInterpolated)
            {
                ParseInterpolatedExpression(false);
                return;
            }

            if (charPre == '"' || charPre == '\'')
            {
                _startQuotation = charPre;
                _tokenType = TokenType.Text;
                return;
            }

            if ((charPre == '0' && (charPost == 'X' || charPost == 'x' || charPost == 'b')))
            {
                _index++;
                _tokenType = TokenType.Int;
                _isHex = charPost != 'b';
                _isBin = charPost == 'b';
                return;
            }

            if (charPre == '#')
            {
                _tokenType = TokenType.PreProcessor;
                return;
            }

            if (IsDigitChar(charPre))
            {
                _tokenType = TokenType.Int;
                return;
            }

            if (charPre == '.')
            {
                // ".5" starts a Double; a '.' not followed by a digit is an operator.
                _tokenType = IsDigitChar(charPost) ? TokenType.Double : TokenType.Operator;
                return;
            }

            if (IsIdentChar(charPre))
            {
                _tokenType = TokenType.Identifier;
                return;
            }

            _tokenType = TokenType.Operator;
        }

        /// <summary>
        /// Does nothing, so a state mapped to it neither emits tokens nor changes; ParseNext still
        /// advances.
        /// </summary>
        private static void ParseNoOp() { }

        /// <summary>
        /// Runs the handler for the current state on the current character, then moves _index on by
        /// one, also when the handler throws. A handler that must consume a second character
        /// increments _index itself, and one that ends a token with StartPos = _index hands the
        /// current character to the next state's token.
        /// </summary>
        private void ParseNext()
        {
            try
            {
                _parseTokenActions[(int)_tokenType]();
            }
            finally
            {
                _index++;
            }
        }

        /// <summary>
        /// Indexed by the numeric value of TokenType, so the order here must match the enum's
        /// declaration order.
        /// </summary>
        private Action[] CreateParseActions()
        => new Action[] {
            ParseNone, ParseComment, ParseCommentBlock,
            ParseText, ParseNoOp, ParseInt,
            ParseNoOp, ParseNoOp, ParseNoOp,
            ParseNoOp, ParseDouble, ParseNoOp,
            ParseNoOp, ParseIdentifier, ParsePreProcessor,
            ParseOperator
        };

        private readonly string _expression;
        private readonly Action[] _parseTokenActions;
        /// <summary>
        /// Current scanner state; ParseNext uses it to pick the handler.
        /// </summary>
        private TokenType _tokenType;
        private List<Token> _declaredList;
        private readonly int _length;
        /// <summary>
        /// Set when a directive token is read, so Parse runs PreProcessor.
        /// </summary>
        private bool _needPreProcessor;
        /// <summary>
        /// Set after each Parse so the next call resets first.
        /// </summary>
        private bool _needReset;
        private bool _isHex;
        private bool _isBin;
        private bool _isExponent;
        private bool _isVerbatim;   // let's ignore escape characters
        private bool _isInterpolated;
        /// <summary>
        /// True while scanning inside the braces of an interpolated string.
        /// </summary>
        private bool _isExpression;
        /// <summary>
        /// Position of the character the current handler is looking at.
        /// </summary>
        private int _index;
    }
}
