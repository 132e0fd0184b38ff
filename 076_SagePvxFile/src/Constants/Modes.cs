namespace Sage.Pvx.File.Constants
{
    public static class Modes
    {
        /// <summary>
        /// Negative modes are per-file options, read through GetFileOption. Positive modes apply to
        /// the environment.
        /// </summary>
        public const int Seperator = -10;
        public const int IsExtended = -9;
        public const int CurrentKey = -7;       // set, get
        public const int KeySize = -6;          // get
        public const int MaxRecordSize = -5;    // set, get
        public const int RecordCount = -4;      // get
        public const int MaxKeySize = -3;       // get
        public const int MaxBufferSize = -2;    // get
        /// <summary>
        /// Cleared before each native call.
        /// </summary>
        public const int ErrorCode = -1;        // get
        public const int BurstMode = 1;         // set, get
        public const int DirtyRead = 2;         // set, get
        public const int LockMode = 3;          // set, get
        public const int ReadOnly = 4;          // set, get
        public const int MaxMemory = 5;         // set, get
        public const int WorkingDirectory = 6;  // set, get
        public const int Prefix = 7;            // set, get
    }
}
