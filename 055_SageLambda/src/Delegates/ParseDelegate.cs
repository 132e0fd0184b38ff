using Sage.Lambda.Internal;
using System.Linq.Expressions;

namespace Sage.Lambda.Delegates
{
    /// <summary>
    /// A delegate that represents an operator or expression handler. This allows the user to define custom operators.
    /// </summary>
    /// <param name="store">The TokenStore to use when parsing this custom operator.</param>
    /// <param name="parseInfo">The Parser context used when parsing this operator.</param>
    /// <returns>An Expression context that represents the expression parsed.</returns>
    public delegate Expression ParseMethod(TokenStore store, ParseInfo parseInfo);

    /// <summary>
    /// A delegate that represents an operator or expression handler. This allows the user to define custom operators.
    /// </summary>
    /// <param name="store">The TokenStore to use when parsing this custom operator.</param>
    /// <param name="parseInfo">The Parser context used when parsing this operator.</param>
    /// <param name="expression">The previous expression.</param>
    /// <param name="token">The current token.</param>
    /// <returns>An Expression context that represents the expression parsed.</returns>
    public delegate Expression ParseOperatorMethod(TokenStore store, ParseInfo parseInfo, Expression expression, Token token);

}
