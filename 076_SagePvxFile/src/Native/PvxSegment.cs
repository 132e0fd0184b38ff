/*
 * Holds a single fixed size constant for index segments.
 */
using Sage.Pvx.File.Enums;

namespace Sage.Pvx.File.Native {
    public static class PvxSegment {
        public const int StructSize = 16;
    }
}
