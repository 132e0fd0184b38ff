/*
 * Builds key-length strings made entirely of character 0 or character 255; a KeySize of 3 gives
 * three of either.
 */
using Sage.Pvx.File.Native;

namespace Sage.Pvx.File.Extensions
{
    public static class PvxIndexInfoExtensions
    {
        public static string Min(this PvxIndexInfo index)
        {
            return new string('\0', index.KeySize);
        }

        public static string Max(this PvxIndexInfo index)
        {
            return new string('\xff', index.KeySize);
        }
    }
}
