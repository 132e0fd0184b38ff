using Sage.Pvx.File.Constants;

namespace Sage.Pvx.File.Enums
{
    /// <summary>
    /// Environment modes read and set through PVGetEnvMode/PVSetEnvMode.
    /// </summary>
    public enum PvxEnvironmentMode
    {
        LastError = Modes.ErrorCode,
        BurstMode = Modes.BurstMode,
        DirtyRead = Modes.DirtyRead,
        LockMode = Modes.LockMode,
        ReadOnly = Modes.ReadOnly,
        MaxMemory = Modes.MaxMemory,
        WorkingDirectory = Modes.WorkingDirectory,
        FilePrefix = Modes.Prefix
    }

    /// <summary>
    /// Per-file options read through GetFileOption.
    /// </summary>
    public enum PvxFileOption
    {
        Seperator = Modes.Seperator,
        HasFullFunctionality = Modes.IsExtended,
        MaxRecordSize = Modes.MaxRecordSize,
        FilesRecords = Modes.RecordCount,
        MaxKeySize = Modes.MaxKeySize,
        MaxBufferSize = Modes.MaxBufferSize
    }
}
