/*
 * Maps OpenMode flags to the native open option word: ReadOnly sets 0x0200, Exclusive sets 0x0400,
 * both give 0x0600, ClearMode gives 0, and other flags add nothing.
 */
using System;

namespace Sage.Pvx.File.Enums
{
    internal static class OpenModes
    {
        internal static UInt16 Convert(OpenMode mode)
        {
            UInt16 result = 0;
            if (mode == OpenMode.ClearMode)
            {
                return result;
            }

            if ((mode & OpenMode.ReadOnly) == OpenMode.ReadOnly)
            {
                result |= 0x0200;
            }
            if ((mode & OpenMode.Exclusive) == OpenMode.Exclusive)
            {
                result |= 0x0400;
            }

            return result;
        }
    }
}
