/*
 * Holds a single key-number constant whose value is -1.
 */
namespace Sage.Pvx.File.Constants
{
    public static class KeyValues
    {
        public const int Current = -1;
    }
}
