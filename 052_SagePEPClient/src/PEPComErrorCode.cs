/*
 * Declares COM-visible error codes shaped as failing COM HRESULTs with the interface facility,
 * numbered upward from 0x200.
 */
using System;
using System.Runtime.InteropServices;

namespace Sage.PEP.Client
{
    [ComVisible(true)]
    [Guid("E87FC546-D610-4370-B011-7712CAA8CFA7")]
    public enum PEPCOMErrorCode
    {
        /// <summary>
        /// The unchecked cast is needed because 0x80040200 exceeds int.MaxValue, so the enum stores
        /// the negative int with the same bits.
        /// </summary>
        GENERAL = unchecked((int)0x80040200),
        INVALID_DATA = unchecked((int)0x80040201),
        DATA_LOCKED = unchecked((int)0x80040202),
        CONNECTION = unchecked((int)0x80040203),
        SERVER = unchecked((int)0x80040204)
    }
}
