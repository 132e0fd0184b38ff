/*
 * Open-mode flags; ReadWrite is zero, meaning no other bit is set.
 */
using System;

namespace Sage.Pvx.File.Enums {
    [Flags]
    public enum OpenMode {
        ReadWrite   = 0,
        ReadOnly    = 1,
        Exclusive   = 2,
        ClearMode   = 4
    }
}
