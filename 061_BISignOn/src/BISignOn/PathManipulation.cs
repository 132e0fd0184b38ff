namespace BISignOn
{
    internal static class PathManipulation
    {
        /// <summary>
        /// The last part of a backslash path: "C:\data\books" gives "books".
        /// </summary>
        public static string StripFileFromPath(string FullPath)
        {
            string[] parts = FullPath.Split('\\');
            return parts[parts.Length - 1];
        }
    }
}
