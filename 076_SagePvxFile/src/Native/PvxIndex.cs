/*
 * Index size constants, kept as fixed literal numbers.
 */
namespace Sage.Pvx.File.Native {
    public static class PvxIndex {
        public const int StructSize = 13;
        public const int BufferSize = 25;
    }
}
