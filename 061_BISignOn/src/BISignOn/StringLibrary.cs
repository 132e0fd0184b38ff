namespace BISignOn
{
    internal static class StringLibrary
    {
        /// <summary>
        /// The whole text in upper case (MAS 90 company codes are kept that way).
        /// </summary>
        public static string getFullUpperCase(string Text)
        {
            return Text.ToUpper();
        }
    }
}
