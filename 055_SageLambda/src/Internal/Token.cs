using System;
using System.Text;

using Sage.Lambda.Enumerations;

namespace Sage.Lambda.Internal
{
    /// <summary>
    /// The token.
    /// </summary>
    public class Token
    {
        /// <summary>
        /// The builder is cleared even if copying fails, so a caller can reuse one buffer for the
        /// next literal. A null builder throws.
        /// </summary>
        public Token(int startPos, TokenType tokType, Operator op, StringBuilder value)
        {
            value = value ?? throw new ArgumentNullException(nameof(value));

            try
            {
                StartPos = startPos;
                TokType = tokType;
                Op = op;
                Value = value.ToString();
            }
            finally
            {
                value.Clear();
            }
        }

        public Token(int startPos, TokenType tokType, Operator op, string value)
        {
            StartPos = startPos;
            TokType = tokType;
            Op = op;
            Value = value;
        }

        /// <summary>
        /// Falls back to the type name when Value is null.
        /// </summary>
        public override string ToString() => Value ?? base.ToString();

        /// <summary>
        /// Gets the token type.
        /// </summary>
        public TokenType TokType { get; }

        /// <summary>
        /// Gets the operator.
        /// </summary>
        public Operator Op { get; }

        /// <summary>
        /// Gets the value.
        /// </summary>
        public string Value { get; }

        /// <summary>
        /// Gets the position
        /// </summary>
        public int StartPos { get; }

        /// <summary>
        /// Gets the end position
        /// </summary>
        public int EndPos => StartPos + (Value?.Length ?? 1);
    }
}
