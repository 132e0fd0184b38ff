namespace Sage.Lambda.Enumerations
{
    /// <summary>
    /// Constraint on the right operand's type relative to the left operand.
    /// </summary>
    public enum RequiredOperandType
    {
        /// <summary>
        /// No required operand type.
        /// </summary>
        None,
        /// <summary>
        /// The operand must match the given left operand.
        /// </summary>
        Same
    }
}
