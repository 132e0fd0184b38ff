/*
 * Bit flags for file options, also carried in PvxFileInfo.Options; each is a separate power of
 * two, so options combine with bitwise OR.
 */
using System;

namespace Sage.Pvx.File.Enums {
    [Flags]
    public enum FileOptions {
        None = 0,
        VariableRecordSize  = 1,
        StripNullKeys       = 2,
        SepInHeader         = 4,
        NoSeperator         = 8,
        Journalize          = 16,
        Compressed          = 32,
        Password            = 64,
        Encrypted           = 128,
        ExtendedRecord      = 256,
        NoReadPassword      = 512,
        ZlibCompression     = 1024
    }
}
