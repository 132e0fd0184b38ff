/*
 * One index key segment: byte size, option flags, field number and field offset.
 */
using Sage.Pvx.File.Enums;

namespace Sage.Pvx.File.Native
{
    public class PvxSegmentInfo
    {
        public byte Size { get; set; }
        public SegmentOptions Options { get; set; }
        public int FieldNumber { get; set; }
        public int FieldOffset { get; set; }
    }
}
