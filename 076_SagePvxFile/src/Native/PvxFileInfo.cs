using System;
using System.Runtime.InteropServices;
using Sage.Pvx.File.Enums;

namespace Sage.Pvx.File.Native {
    /// <summary>
    /// Sequential layout must match the native header field for field; reordering, resizing or
    /// adding fields breaks marshalling.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct PvxFileInfo {
        /// <summary>
        /// Record counts are split into two 32-bit halves; the full count is High * 2^32 + Low,
        /// e.g. High 1, Low 5 gives 4294967301.
        /// </summary>
        public UInt32 MaxRecordsLow;               /* Low 4 bytes of max records      */
        public UInt32 MaxRecordsHigh;              /* High 4 bytes of max records     */
        public UInt32 CurRecordsLow;               /* Cur num records: low 4          */
        public UInt32 CurRecordsHigh;              /* High 4 bytes of cur records     */
        public UInt32 AllocRecordsLow;             /* Number of records allocated     */
        public UInt32 AllocRecordsHigh;            /* High 4 bytes of alloc records   */
        public UInt32 CreateTime;	        /* Time file created or updated    */
        /// <summary>
        /// Stored as the native int bit set; only values defined in FileOptions are named.
        /// </summary>
        public FileOptions Options;	        /* File options ...                */
        public int FileType;	        /* Type of file, variable/fixed    */
        public int RecordSize;	            /* Number of bytes per record      */
        public int NumIndexes;		        /* Number of indexes for this file */
        public int BufferSize;              /* Buffer size of record           */
        public int NumSegments;             /* Number of index segments        */
        /// <summary>
        /// Two trailing bytes, so the marshalled size may include padding after them.
        /// </summary>
        public byte SizeFlag;               /* Size flag for extended stuff.   */
        public byte Seperator;              /* Seperator character.            */
    }
}
