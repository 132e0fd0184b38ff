/*
 * Filters a token list by conditional directives. Execute copies ordinary tokens to a new list,
 * applies #define and #undef to a set of symbols, and hands each #if to ParseIf, which consumes
 * tokens up to its #endif and keeps only those in the active branch. Both read through one shared
 * cursor, _index, via GetNext, so a directive's symbol is consumed and never reaches the output.
 * _nesting counts #if blocks not yet closed, and errors are reported through Parser.Assert with
 * the offending token.
 */
using System;
using System.Collections.Generic;

using Sage.Lambda.Enumerations;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// The pre processor.
    /// </summary>
    public class PreProcessor
    {
        /// <summary>
        /// Starts with no defined symbols.
        /// </summary>
        public PreProcessor(List<Token> tokens)
        {
            _tokens = tokens ?? throw new ArgumentNullException(nameof(tokens));
            _defines = new HashSet<string>();
        }

        /// <summary>
        /// The given symbols are copied into a new set, so later #define and #undef do not change
        /// the caller's sequence.
        /// </summary>
        public PreProcessor(List<Token> tokens, IEnumerable<string> defines)
        {
            _tokens = tokens ?? throw new ArgumentNullException(nameof(tokens));
            if (defines == null) throw new ArgumentNullException(nameof(defines));
            _defines = new HashSet<string>(defines);
        }

        /// <summary>
        /// The execute.
        /// </summary>
        /// <returns>
        /// The <see cref="List{Token}"/>.
        /// </returns>
        public List<Token> Execute()
        {
            var tokenList = new List<Token>();

            // ParseIf and ParseDefine advance the same cursor, so this loop resumes after whatever
            // they consumed.
            for (var token = GetNext(); token != null; token = GetNext())
            {
                if (token.TokType == TokenType.PreProcessor)
                {
                    if (token.Value.Equals("#define"))
                    {
                        ParseDefine(token);
                        continue;
                    }

                    if (token.Value.Equals("#undef"))
                    {
                        ParseDefine(token, true);
                        continue;
                    }

                    if (token.Value.Equals("#if"))
                    {
                        ParseIf(token, tokenList);
                        continue;
                    }

                    // Any other directive at top level, including #else or #endif without an #if,
                    // is reported as invalid.
                    Parser.Assert(false, $"Invalid preprocessor directive: '{token.Value}'.", token, "Execute");
                }
                else
                {
                    tokenList.Add(token);
                }
            }

            // An #if whose #endif was never reached leaves the count above zero.
            if (_nesting != 0)
                throw new ApplicationException("Missing preprocessor directive symbol '#endif'.");

            return tokenList;
        }

        /// <summary>
        /// The get next.
        /// </summary>
        /// <returns>
        /// The <see cref="Token"/>.
        /// </returns>
        private Token GetNext()
            => _index < _tokens.Count ? _tokens[_index++] : null;

        private void ParseDefine(Token token, bool undefine = false)
        {
            // The token after the directive is its symbol; it is consumed here so it is not copied
            // to the output.
            var tok = GetNext();

            Parser.Assert(tok != null, $"Missing preprocessor directive symbol '{token.Value}'.", token, "ParseDefine");
            Parser.Assert(tok.TokType == TokenType.Identifier, $"Invalid preprocessor directive symbol '{tok.Value}'.", tok, "ParseDefine");

            if (undefine)
            {
                if (_defines.Contains(tok.Value))
                {
                    _defines.Remove(tok.Value);
                }
                return;
            }

            if (!_defines.Contains(tok.Value))
            {
                _defines.Add(tok.Value);
            }
        }

        /// <summary>
        /// Handles #if SYM, #if !SYM and #if (SYM). Tokens are kept only while the branch is
        /// active, and #else flips it once. bActive is false inside an excluded enclosing branch.
        /// </summary>
        private void ParseIf(Token token, List<Token> tokens, bool bActive = true)
        {
            // Accepted forms are SYM, !SYM, (SYM) and !(SYM); the '!' must come before the
            // parenthesis.
            var tok = GetNext();
            var bInvert = false;

            if (tok.Value.Equals("!"))
            {
                bInvert = true;
                tok = GetNext();
            }

            Parser.Assert(tok != null, $"Missing preprocessor directive symbol '{token.Value}'.", token, "ParseIf");

            if (tok.Value.Equals("("))
            {
                tok = GetNext();
                Parser.Assert(tok != null, $"Missing preprocessor directive symbol '{token.Value}'.", token, "ParseIf");

                var t = GetNext();

                Parser.Assert(t != null, $"Expected an operator of '{"("}'.", tok, "ParseIf");
                Parser.Assert(t.Value.Equals(")"), $"Expected an operator of '{"("}'.", t, "ParseIf");
            }

            Parser.Assert(tok.TokType == TokenType.Identifier, $"Invalid preprocessor directive symbol '{tok.Value}'.", tok, "ParseIf");

            if (tok.TokType != TokenType.Identifier)
            {
                throw new ApplicationException($"Invalid preprocessor directive symbol '{tok.Value}'.");
            }

            var bDefined = _defines.Contains(tok.Value);
            // With defines {DEBUG}, "#if !DEBUG a #else b #endif" gives bValid false, so 'a' is
            // dropped; #else flips it and 'b' is kept.
            var bValid = bInvert ? !bDefined : bDefined;
            var bHasElse = false;

            // Marks this block as open until its #endif is consumed.
            ++_nesting;

            for (token = GetNext(); token != null; token = GetNext())
            {
                if (token.TokType == TokenType.PreProcessor)
                {
                    // Defines and undefines are applied only inside an active branch.
                    if (token.Value.Equals("#define"))
                    {
                        // In an inactive branch the symbol token is still consumed so it is not
                        // copied as an ordinary token.
                        if (bActive && bValid) ParseDefine(token); else GetNext();
                    }
                    else if (token.Value.Equals("#undef"))
                    {
                        if (bActive && bValid) ParseDefine(token, true); else GetNext();
                    }
                    else if (token.Value.Equals("#if"))
                    {
                        // Nested #if blocks keep their tokens and defines only when the enclosing
                        // branch is active.
                        ParseIf(token, tokens, bActive && bValid);
                    }
                    else if (token.Value.Equals("#else"))
                    {
                        // A second #else in the same block is reported.
                        Parser.Assert(!bHasElse, "Missing preprocessor directive symbol '#endif'.", token, "ParseIf");

                        bHasElse = true;
                        bValid = !bValid;
                    }
                    else if (token.Value.Equals("#endif"))
                    {
                        // The loop stops at this block's own #endif; nested blocks consume theirs
                        // in the recursive call.
                        break;
                    }
                    else
                    {
                        Parser.Assert(false, $"Invalid preprocessor directive: '{token.Value}'.", token, "ParseIf");
                    }
                }
                else if (bActive && bValid)
                {
                    tokens.Add(token);
                }
            }

            // If the tokens ran out first, token is null and the missing #endif is reported.
            Parser.Assert(string.Equals(token?.Value, "#endif"), "Missing preprocessor directive symbol '#endif'.", token, "ParseIf");

            --_nesting;
        }

        private readonly HashSet<string> _defines;
        private readonly List<Token> _tokens;
        private int _nesting;
        private int _index;
    }
}
