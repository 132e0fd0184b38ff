/*
 * Holds the markers used to recognise lines in the launcher menu files, and the characters those
 * lines are split on or trimmed of.
 */
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data {
    public static class ElementTag {
        public const string Comment = ";";
        public const string Module = "module=";
        public const string Menu = "menu=";
        public const string MenuTerminator = "menu=*";
        public const string Button = "button";
        public const string Space = "space";
        public const string Link = "link";
        public const string Task = "task";
        public const string View = " view";
        public static char[] CommentChars = new[] { ';' };
        /// <summary>
        /// Leading '0' characters are trimmed from task ids, so "0042" becomes "42".
        /// </summary>
        public static char[] FillerChars = new[] { '0' };
    }
}
