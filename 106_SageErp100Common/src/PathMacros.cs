using System.Collections.Generic;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// Macro path definitions.
    /// </summary>
    public static class PathMacros
    {
        /// <summary>
        /// Defines for path macro's in menu definitions.
        /// </summary>
        public const string Server = "{$server}";
        /// <summary>
        /// Each macro must be unique and must begin with "{$", because ResolvePath checks for that
        /// prefix before trying to match any of them.
        /// </summary>
        public const string Mas90 = "{$mas90}";
        public const string Launcher = "{$launcher}";
        public const string Home = "{$home}";
        public const string System = "{$system}";
        public const string Html = "{$html}";
        public const string User = "{$user}";

        /// <summary>
        /// Information used to parse out path information.
        /// </summary>
        public static List<string> All = new List<string>
        {
            Server,
            Mas90,
            Launcher,
            Home,
            System,
            Html,
            User
        };
    }
}
