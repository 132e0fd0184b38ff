/*
 * Holds fixed user-facing text for disconnecting from bank feeds and for correcting the account
 * email, so every caller shows the same wording.
 */
namespace Lorvovia.BankingCloud.Common
{
    /// <summary>
    /// Message Strings
    /// </summary>
    public static class Messages
    {
        public const string DirectBankWarning = "You can disconnect from Ledgerline Bank Feeds; however, you also need to contact your bank to cancel authorization.";
        public const string IncorrectEmailInstructions = "Please contact support to update the email address associated with your Ledgerline Bank Feeds account.";
    }
}
