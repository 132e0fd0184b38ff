/*
 * Lock-checking bit flags; no member is zero, so a default value matches none.
 */
using System;

namespace Sage.Pvx.File.Enums {
    [Flags]
    public enum LockMode {
        DontCheckLock       = 1,
        CheckLock           = 2,
        CheckLockNoWait     = 4,
        HeaderLockNoWait    = 8
    }
}
