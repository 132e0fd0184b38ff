/*
 * Read directions are whole values (Previous equals Current|Next), combinable with the high-bit
 * Lock or Unlock.
 */
using System;

namespace Sage.Pvx.File.Enums {
    [Flags]
    public enum ReadMode {
        Current = 1,
        Next    = 2,
        Previous= 3,
        Lock    = 0x1000,
        Unlock  = 0x2000
    }
}
