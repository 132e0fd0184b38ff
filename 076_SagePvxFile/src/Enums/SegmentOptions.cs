/*
 * Per-segment key option flags, each a separate bit from 0x1 to 0x2000, so several combine on one
 * segment with bitwise OR.
 */
using System;

namespace Sage.Pvx.File.Enums {
    [Flags]
    public enum SegmentOptions {
        None            = 0,
        Unique          = 1,
        Uppercase       = 2,
        Lowercase       = 4,
        TableTranslate  = 8,
        SwapByteOrder   = 0x10,
        NonUnique       = 0x20,
        NullSegment     = 0x40,
        Descending      = 0x80,
        NullKey         = 0x100,
        AutoIncrement   = 0x200,
        ZString         = 0x400,

        AutoIncrementZero   =0x800,
        /// <summary>
        /// Shares the 0x800 bit with AutoIncrementZero, so the two are indistinguishable at
        /// runtime.
        /// </summary>
        AutoIncrementSpace  =AutoIncrementZero,

        SignedInteger       =0x2000
    }
}
