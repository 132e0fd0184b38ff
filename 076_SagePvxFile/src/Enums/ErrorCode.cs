/*
 * Lists the status codes the native file library reports, each with a human-readable Description
 * attribute. NativeMethods.GetFileError casts the raw native number straight to this type, so a
 * number without a member still arrives as an unnamed ErrorCode value.
 */
using System.ComponentModel;

namespace Sage.Pvx.File.Enums
{
    /// <summary>
    /// Zero means success. Positive values describe record and key outcomes such as a missing key
    /// or end of file. Negative values describe file-level failures such as a missing file, a wrong
    /// open mode or a memory error.
    /// </summary>
    public enum ErrorCode
    {
        [Description("No error occured.")]
        NoError = 0,
        [Description("Invalid arguments passed to function call.")]
        InvalidArguments = 1,
        [Description("An existing record in the file.")]
        RecordExists = 2,
        [Description("Another I/O operation is currently being performed.")]
        IOInProgress = 3,
        [Description("The key (STATION NUMBER) is not present.")]
        KeyNotFound = 4,
        /// <summary>
        /// Sequential reads can expect this code once they step past the last record or the file
        /// holds no records.
        /// </summary>
        [Description("End of file was reached or File is empty.")]
        EndOfFile = 5,
        [Description("I/O system could not position file pointer.")]
        FileNotPositioned = 6,
        [Description("'Current' key value is '-NONE' but process executed.")]
        NoCurrentKey = 7,
        [Description("Empty key value for file whose natural index is not 'NONE'.")]
        KeyEmpty = 8,
        [Description("PVWRITE attempted to add new record with the first KEY value and the analysis is a system level C analysis.")]
        SystemCAnalysis = 9,
        [Description("Attempted to write corrupted record to a file.")]
        CorruptedRecord = 10,
        [Description("On open(), required to open existing file was not found.")]
        FileNotFound = -1,
        [Description("Operating system error opening file (bad drive or directory name.")]
        SystemFileError = -2,
        [Description("No existing file and a new file could not be created.")]
        FileNotCreated = -3,
        [Description("The file was not opened exclusively.")]
        FileNotExclusive = -4,
        [Description("The file was not opened read-only.")]
        FileNotReadOnly = -5,
        [Description("No KI/KP exists or the KI/KP is corrupt.")]
        FileIndexInvalid = -6,
        [Description("The maximun record size is exceeded by trying to write a record greater than 4,096 characters.")]
        FileMaxRecSize = -7,
        [Description("Version of PVx used to write the file is not compatible with this version of PVx.")]
        VersionIncompat = -9,
        [Description("File was not compiled into the calling module.")]
        UnkFileOpened = -10,
        [Description("File was not opened in a Read/Write mode.")]
        WriteModeError = -11,
        [Description("Memory allocation failed.")]
        MemoryError = -12,
        [Description("Failure to close file")]
        CloseError = -13,
        [Description("File is busy.")]
        FileBusy = -14
    }
}
