namespace Sage.Lambda.Enumerations
{
    /// <summary>
    /// Groups operators by how the parser combines them with operands.
    /// </summary>
    public enum OperatorType
    {
        /// <summary>
        /// An unknown type.
        /// </summary>
        Unknown,
        /// <summary>
        /// Operators that are related to returning from a function or other such flow-control type.
        /// </summary>
        Return,
        /// <summary>
        /// The open operator, ex. '{','['
        /// </summary>
        Open,
        /// <summary>
        /// The close operator, ex. '}',']'
        /// </summary>
        Close,
        /// <summary>
        /// Unary prefix operator, ex. '!', '--'
        /// As an example, you cannot specify "-5++", the only valid combination would be "--5++"
        /// </summary>
        PrefixUnary,
        /// <summary>
        /// Unary post operator, ex. '!', '--'
        /// </summary>
        PostUnary,
        /// <summary>
        /// Binary operator, ex. '+', '||'
        /// </summary>
        Binary,
        /// <summary>
        /// A Binary operator for conditionals. This type is not evaluated in binary groupping like other Binary types.
        /// </summary>
        Conditional,
        /// <summary>
        /// An assignment operator.
        /// </summary>
        Assign,
        /// <summary>
        /// A Primary group.
        /// </summary>
        Primary
    }
}
