/*
 * Enumerates token kinds. None is first, so it is the default value 0, and the others follow in
 * declared order.
 */
namespace Sage.Lambda.Enumerations
{
    public enum TokenType
    {
        None,

        Comment,

        CommentBlock,

        Text,

        Char,

        Int,

        UInt,

        Long,

        ULong,

        Float,

        Double,

        Decimal,

        Bool,

        Identifier,

        PreProcessor,

        Operator,

        Expression
    }
}
