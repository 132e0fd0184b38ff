/*
 * Numeric status codes from 0 to 46, with Success as zero and every other member a distinct
 * failure or condition; IPvxBaseFile exposes one of these through its settable Error property.
 * Each member has an explicit number, so reordering the members leaves the values unchanged. Code
 * that stores or compares the raw integers relies on those numbers staying fixed.
 */
using System;

namespace Sage.Pvx.File.Enums {
    public enum ErrorCode {
        Success = 0,
        CantOpen = 1,
        BadFileHandle = 2,
        InvalidKey = 3,
        EndOfFile = 4,
        BadType = 5,
        InvalidKeyNumber = 6,
        InvalidKeyLength = 7,
        NoMemory = 8,
        IoOffset = 9,
        IoFailed = 10,
        IoWrong = 11,
        KeySizeWrong = 12,
        RecordSizeWrong = 13,
        SeekFailed = 14,
        ReadFailed = 15,
        ReadShort = 16,
        BadFunction = 17,
        IndexedFile = 18,
        WriteFailed = 19,
        IoBadAddress = 20,
        IoDelete = 21,
        IoNoEof = 22,
        Busy = 23,
        FileFull = 24,
        NotRegistered = 25,
        DuplicateOrMissing = 26,
        IoRecordSize = 27,
        IoBadSegment = 28,
        IndexedHeader = 29,
        DecompressionFail = 30,
        PasswordWrong = 31,
        BadOffset = 32,
        NoSuchFile = 33,
        RestrictFailed = 34,
        AccessViolation = 35,
        TransactionBegin = 36,
        TransactionRollback = 37,
        FileBusy = 38,
        MissingInfo = 39,
        VersionWrong = 40,
        BadBuffer = 41,
        NoFileHandles = 42,
        NetworkFailure = 43,
        Version = 44,
        SecurityFailure = 45,
        NoSupported = 46
    }
}
