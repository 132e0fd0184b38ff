namespace Sage.Fenrerix.Common
{
    /// <summary>
    /// Represents a quick invoice payment status.
    /// </summary>
    public enum PaymentStatus
    {
        /// <summary>
        /// Values start at 1, so a default of 0 matches no status.
        /// </summary>
        Unpaid = 1,

        Paid = 2,

        PartiallyPaid = 3
    }
}
