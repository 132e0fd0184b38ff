/*
 * Wraps the native pvxio.dll entry points for environments, file opening, dictionary and index
 * description, and record reading, writing, seeking and removal. Each public wrapper that calls
 * the library does so inside one static lock, so calls from all threads are serialized. Most
 * wrappers check the handle first and throw PvxFileException for 0 or -1. Most file operations
 * first reset the handle's error code through SetEnvironmentMode, so a following GetFileError
 * reports only that call. The lock is reentrant, which lets wrappers such as ReadFile call
 * SetEnvironmentMode while holding it.
 */
using Sage.Pvx.File.Enums;
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace Sage.Pvx.File.Native
{
    public static class NativeMethods
    {
        #region Constants

        /// <summary>
        /// Size of the buffer that receives one index description: a 38-byte header plus
        /// MaxKeyCount segments of 16 bytes each, 38 + 16 × 16 = 294.
        /// </summary>
        private const int MaxIndexInfoSize = 294;
        private const int MaxKeyCount = 16;
        /// <summary>
        /// Compared with the first four bytes of a dictionary entry, read with BitConverter, to
        /// recognize entries that carry index names.
        /// </summary>
        private const int KeyHeader = 0x59454B06;
        /// <summary>
        /// Handle value -1, which, like zero, marks a handle as unusable.
        /// </summary>
        private static readonly IntPtr _invalidHandle = new IntPtr(-1);
        /// <summary>
        /// One key buffer shared by all GetKey calls; it is only touched inside the lock.
        /// </summary>
        private static readonly byte[] _keyBuffer = new byte[1024];
        private static readonly object _lock = new object();

        #endregion Constants

        #region P/Invoke

        /// <summary>
        /// Zeroes the index description buffer before each DescribeIndexes request.
        /// </summary>
        [DllImport("kernel32.dll", EntryPoint = "RtlFillMemory")]
        internal static extern void FillMemory(IntPtr destination, uint length, byte fill);

        [DllImport("pvxio.dll", EntryPoint = "PVK_RegisterKey", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeRegister(IntPtr environment, string registrationKey, int registrationNumber);

        [DllImport("pvxio.dll", EntryPoint = "PVK_AllocEnv", SetLastError = true)]
        internal static extern IntPtr NativeAllocEnv();

        [DllImport("pvxio.dll", EntryPoint = "PVK_DeAllocEnv", SetLastError = true)]
        internal static extern void NativeDeallocEnv(IntPtr environment);

        [DllImport("pvxio.dll", EntryPoint = "PVGetEnvMode", SetLastError = true)]
        internal static extern IntPtr NativeGetEnvMode(IntPtr environment, int mode);

        [DllImport("pvxio.dll", EntryPoint = "PVSetEnvMode", SetLastError = true)]
        internal static extern int NativeSetEnvMode(IntPtr environment, int mode, IntPtr value);

        [DllImport("pvxio.dll", EntryPoint = "PVK_OpenExt", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern IntPtr NativeOpenFile(IntPtr environment, string path, string password, int passwordLength, UInt16 option, ref int error);

        [DllImport("pvxio.dll", EntryPoint = "PVDescribeFile", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeDescribeFile(IntPtr file, ref PvxFileInfo fileInfo);

        [DllImport("pvxio.dll", EntryPoint = "PVDescribeIndex", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeDescribeIndex(IntPtr file, int startIndex, ref int indexCount, ref int segmentCount, IntPtr indexInfos, IntPtr segments);

        [DllImport("pvxio.dll", EntryPoint = "PVK_read", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeReadFile(IntPtr file, [MarshalAs(UnmanagedType.LPArray)] byte[] buffer, int bufferSize, ReadMode mode);

        [DllImport("pvxio.dll", EntryPoint = "PVK_remove", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeRemoveFile(IntPtr file, string key, int keySize);

        [DllImport("pvxio.dll", EntryPoint = "PVK_dict", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeDictionary(IntPtr file, int index, [MarshalAs(UnmanagedType.LPArray)] byte[] buffer, int bufferSize);

        [DllImport("pvxio.dll", EntryPoint = "PVK_write", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeWriteFile(IntPtr file, string record, int recordSize, string key, int keySize);

        [DllImport("pvxio.dll", EntryPoint = "PVK_GetKey", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeGetKey(IntPtr file, [MarshalAs(UnmanagedType.LPArray)] byte[] buffer, int bufferSize, int keyNumber);

        [DllImport("pvxio.dll", EntryPoint = "PVK_getpos", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern UInt32 NativeGetPos(IntPtr file);

        [DllImport("pvxio.dll", EntryPoint = "PVK_setpos", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeSetPos(IntPtr file, UInt32 address);

        [DllImport("pvxio.dll", EntryPoint = "PVK_close", SetLastError = true)]
        internal static extern int NativeCloseFile(IntPtr file);

        [DllImport("pvxio.dll", EntryPoint = "PVK_seek", CharSet = CharSet.Ansi, SetLastError = true, BestFitMapping = false)]
        internal static extern int NativeSeekFile(IntPtr file, string key, int keySize, int keyNumber);

        [DllImport("pvxio.dll", EntryPoint = "PVK_geterrno", SetLastError = true)]
        internal static extern int NativeGetFileError(IntPtr file);

        #endregion P/Invoke

        #region Private Methods

        /// <summary>
        /// Throws PvxFileException for a zero or -1 handle, the same test IsHandleValid makes.
        /// </summary>
        private static void VerifyHandle(IntPtr file)
        {
            if (file.Equals(IntPtr.Zero) || file.Equals(_invalidHandle))
            {
                throw new PvxFileException("File handle is invalid.");
            }
        }

        #endregion Private Methods

        #region Public Methods

        /// <summary>
        /// Returns the native environment handle unchecked; Register, OpenFile and the environment
        /// mode calls verify it when it is passed in.
        /// </summary>
        public static IntPtr AllocEnvironment()
        {
            lock (_lock)
            {
                return NativeAllocEnv();
            }
        }

        /// <summary>
        /// True when the native registration call returns 0.
        /// </summary>
        public static bool Register(IntPtr environment, string registrationKey, int registrationNumber)
        {
            VerifyHandle(environment);
            lock (_lock)
            {
                return NativeRegister(environment, registrationKey, registrationNumber) == 0;
            }
        }

        public static IntPtr GetEnvironmentMode(IntPtr environment, int mode)
        {
            VerifyHandle(environment);
            lock (_lock)
            {
                return NativeGetEnvMode(environment, mode);
            }
        }

        /// <summary>
        /// A negative native result throws PvxFileException with its absolute value, so -12 is
        /// reported as 12; zero or positive results are returned.
        /// </summary>
        public static int SetEnvironmentMode(IntPtr environment, int mode, IntPtr value)
        {
            VerifyHandle(environment);

            lock (_lock)
            {
                var result = NativeSetEnvMode(environment, mode, value);
                if (result < 0)
                {
                    throw new PvxFileException(Math.Abs(result), "SetEnvironmentMode");
                }

                return result;
            }
        }

        /// <summary>
        /// Reads a file-level setting by passing the file handle to the environment mode call; only
        /// negative modes are accepted, and zero or positive ones throw
        /// ArgumentOutOfRangeException.
        /// </summary>
        public static IntPtr GetFileOption(IntPtr file, int fileMode)
        {
            VerifyHandle(file);

            if (fileMode >= 0)
            {
                throw new ArgumentOutOfRangeException("fileMode");
            }

            lock (_lock)
            {
                return NativeGetEnvMode(file, fileMode);
            }
        }

        /// <summary>
        /// Opens a file in the given environment and returns its handle. The password length sent
        /// is 0 for a null or empty password, and the OpenMode flags are translated by
        /// OpenModes.Convert. An unusable returned handle throws PvxFileException before the error
        /// code is reset.
        /// </summary>
        public static IntPtr OpenFile(
            IntPtr environment
            , string path
            , string password = null
            , OpenMode openMode = OpenMode.ReadWrite)
        {
            VerifyHandle(environment);
            if (string.IsNullOrEmpty(path))
            {
                throw new ArgumentNullException("path");
            }

            lock (_lock)
            {
                int error = 0;
                var handle = NativeOpenFile(environment, path, password, string.IsNullOrEmpty(password) ? 0 : password.Length, OpenModes.Convert(openMode), ref error);
                VerifyHandle(handle);

                // Clear the error code.
                NativeSetEnvMode(handle, Constants.Modes.ErrorCode, IntPtr.Zero);

                return handle;
            }
        }

        /// <summary>
        /// Casts the native error number to ErrorCode without checking that a member exists.
        /// </summary>
        public static ErrorCode GetFileError(IntPtr file)
        {
            VerifyHandle(file);
            lock (_lock)
            {
                return (ErrorCode)NativeGetFileError(file);
            }
        }

        /// <summary>
        /// Closes a valid handle and always sets the caller's variable to zero, even if the close
        /// throws, so a second call on the same variable does nothing.
        /// </summary>
        public static void CloseFile(ref IntPtr file)
        {
            lock (_lock)
            {
                try
                {
                    if (IsHandleValid(file))
                    {
                        NativeCloseFile(file);
                    }
                }
                finally
                {
                    file = IntPtr.Zero;
                }
            }
        }

        /// <summary>
        /// Fills the caller's file description and returns true when the native call reports
        /// nonzero.
        /// </summary>
        public static bool DescribeFile(IntPtr file, ref PvxFileInfo fileInfo)
        {
            VerifyHandle(file);

            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);

                return NativeDescribeFile(file, ref fileInfo) != 0;
            }
        }

        /// <summary>
        /// Builds one PvxIndexInfo for each index the file reports. It first calls DescribeFile for
        /// the index count, then scans dictionary entries for index names, then asks the library to
        /// describe each index in turn. From each raw buffer it decodes the key size, the segment
        /// count and the segments. Any native failure, or a segment count outside 0 to 16, returns
        /// false and leaves indexes holding whatever was added before.
        /// </summary>
        public static bool DescribeIndexes(IntPtr file, out IList<PvxIndexInfo> indexes)
        {
            VerifyHandle(file);

            // Setup.
            indexes = new List<PvxIndexInfo>();
            var fileInfo = new PvxFileInfo();
            // Names keyed by index number, taken from dictionary entries whose header matches.
            // Bytes 4 to 6 hold the number as digits, so "002" gives 2, byte 7 holds the name's
            // length, and the name starts at byte 8. Non-digit bytes throw FormatException, and a
            // repeated number throws ArgumentException.
            var capacityNames = new Dictionary<int, string>();
            var keyBuffer = new byte[1024];
            // Dictionary entries are read from 1 upward until the native call returns 0 or less.
            int index = 1;

            // DescribeFile takes the lock and clears the error code itself. The dictionary loop
            // below takes the lock as well.
            if (!DescribeFile(file, ref fileInfo))
            {
                return false;
            }

            #region Read Index Names

            // Read dictionary items.
            lock (_lock)
            while (NativeDictionary(file, index++, keyBuffer, keyBuffer.Length) > 0)
            {
                // An entry is an "index" if it starts with the key header.
                if (BitConverter.ToInt32(keyBuffer, 0) == KeyHeader)
                {
                    // The next three bytes indicate the index number.
                    var indexNumber = Convert.ToInt32(Encoding.Default.GetString(keyBuffer, 4, 3));

                    // The name of the index is in a segment.
                    var name = Encoding.Default.GetString(keyBuffer, 8, keyBuffer[7]);

                    // Capacity names will be returned in uppercase.
                    capacityNames.Add(indexNumber, name.ToUpper());
                }
            }

            #endregion Read Index Names

            lock (_lock)
            {
                // The unmanaged buffer is reused for every index and freed in the finally block,
                // including on an early false return.
                var indexInfos = Marshal.AllocHGlobal(MaxIndexInfoSize); // <-- Allocate memory to hold the array of "index info" for the capacity.
                try
                {
                    for (index = 0; index < fileInfo.NumIndexes; index++)
                    {
                        var indexCount = index + 1;   // Request is the index plus one to return all up to requested index.
                        var segmentCount = 0;  // <-- ...will load the number of segments in the index.

                        // Clear the index info's.
                        FillMemory(indexInfos, (uint)MaxIndexInfoSize, 0);

                        // Describe the (index).
                        if (NativeDescribeIndex(file, index, ref indexCount, ref segmentCount, indexInfos, IntPtr.Add(indexInfos, 38)) == 0)
                        {
                            return false;
                        }

                        //
                        // Extract index info from large array.
                        //

                        var indexInfo = new PvxIndexInfo
                        {
                            IndexNumber = index
                            , KeySize = Marshal.ReadInt32(indexInfos) // <-- Extra bytes in the buffer are the segments, so not so important.
                        };

                        // Assign the index name (or keep it blank).
                        if (capacityNames.ContainsKey(index))
                        {
                            // Indexes without a matching dictionary entry keep a null Name.
                            indexInfo.Name = capacityNames[index];
                        }

                        // The header holds the key size at offset 0 and the segment count at
                        // offset 4.
                        segmentCount = Marshal.ReadInt32(indexInfos, 4); // <-- Gets loaded with the number of segments in the index.
                        if (segmentCount < 0 || segmentCount > MaxKeyCount)
                        {
                            return false;
                        }

                        // Index segment information starts at 38 bytes into the index info buffer.
                        var segmentBuffer = IntPtr.Add(indexInfos, 38);

                        for (int i = 0; i < segmentCount; i++)
                        {
                            // Each 16-byte segment record holds its size in byte 0, option flags
                            // at offset 4, the field number at offset 8 and the field offset at
                            // offset 12.
                            int fieldNumber = Marshal.ReadInt32(segmentBuffer, 8);
                            // Field numbers below 255 are shifted from one-based to zero-based, so
                            // 3 becomes 2; 255 and above are kept as read.
                            if (fieldNumber < 255)
                            {
                                // Calculations based on zero-basis.
                                fieldNumber--;
                            }

                            var segmentInfo = new PvxSegmentInfo
                            {
                                Size = Marshal.ReadByte(segmentBuffer)
                                , Options = (SegmentOptions)Marshal.ReadInt32(segmentBuffer, 4)
                                , FieldNumber = fieldNumber
                                , FieldOffset = Marshal.ReadInt32(segmentBuffer, 12)
                            };

                            // Add to index.
                            indexInfo.Segments.Add(segmentInfo);

                            // Unmanaged structure is 16 bytes.
                            segmentBuffer += 16;
                        }

                        var lastIndex = indexInfo.Segments.Count - 1;
                        // Where the last segment begins within the key: a 12-byte key whose last
                        // segment is 4 bytes gives 8.
                        indexInfo.LastSegmentOffset = indexInfo.KeySize - indexInfo.Segments[lastIndex].Size;

                        // Add to list.
                        indexes.Add(indexInfo);
                    }
                }
                finally
                {
                    Marshal.FreeHGlobal(indexInfos);
                }
            }

            return true;
        }

        /// <summary>
        /// Reads one dictionary entry into the caller's buffer after resetting the error code; a
        /// result of 0 or less means no entry. TableName reads entry 0, and Columns reads entries
        /// from 1.
        /// </summary>
        public static int ReadDictionary(IntPtr file, int index, [MarshalAs(UnmanagedType.LPArray)] byte[] buffer, int bufferSize)
        {
            VerifyHandle(file);

            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);
                return NativeDictionary(file, index, buffer, bufferSize);
            }
        }

        /// <summary>
        /// Reads a record into the caller's buffer using the given read mode, Next by default, and
        /// returns the native result.
        /// </summary>
        public static int ReadFile(IntPtr file, [MarshalAs(UnmanagedType.LPArray)] byte[] buffer, int bufferSize, ReadMode mode = ReadMode.Next)
        {
            VerifyHandle(file);

            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);
                return NativeReadFile(file, buffer, bufferSize, mode);
            }
        }

        /// <summary>
        /// Copies the current key for keyNumber into the shared buffer and decodes it as UTF-8. A
        /// native result of 255 is taken as no key, and longer keys are cut to keySize, so a
        /// 20-byte result with keySize 12 yields 12. A negative result gives an empty string but is
        /// still returned.
        /// </summary>
        public static int GetKey(IntPtr file, out string key, int keyNumber, int keySize)
        {
            VerifyHandle(file);

            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);

                var count = NativeGetKey(file, _keyBuffer, _keyBuffer.Length, keyNumber);
                if (count == 0xff)
                {
                    count = 0;
                }

                if (count > keySize)
                {
                    count = keySize;
                }

                key = Encoding.UTF8.GetString(_keyBuffer, 0, count < 0 ? 0 : count);

                return count;
            }
        }

        /// <summary>
        /// Returns the file's current record address; SetPos accepts an address of the same UInt32
        /// form.
        /// </summary>
        public static UInt32 GetPos(IntPtr file)
        {
            VerifyHandle(file);

            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);
                return NativeGetPos(file);
            }
        }

        public static int SetPos(IntPtr file, UInt32 address)
        {
            VerifyHandle(file);
            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);
                return NativeSetPos(file, address);
            }
        }

        /// <summary>
        /// Positions the file at key on the given index. Callers pass a zero-based key number,
        /// which is sent one-based, so 0 becomes 1. A null or empty key is sent with length 0.
        /// </summary>
        public static int SeekFile(IntPtr file, string key, int keyNumber)
        {
            VerifyHandle(file);
            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);
                return NativeSeekFile(file, key, string.IsNullOrEmpty(key) ? 0 : key.Length, keyNumber += 1); // <-- needs to be 1 based
            }
        }

        /// <summary>
        /// Deletes the record with the given key; the key length sent is 0 for a null or empty key.
        /// </summary>
        public static int RemoveFile(IntPtr file, string key)
        {
            VerifyHandle(file);
            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);

                return NativeRemoveFile(file, key, string.IsNullOrEmpty(key) ? 0 : key.Length);
            }
        }

        /// <summary>
        /// Writes a record, optionally under a key; each length sent is 0 for a null or empty
        /// string and otherwise the string's character count.
        /// </summary>
        public static int WriteFile(IntPtr file, string record, string key = null)
        {
            VerifyHandle(file);
            lock (_lock)
            {
                SetEnvironmentMode(file, Constants.Modes.ErrorCode, IntPtr.Zero);
                return NativeWriteFile(file, record, string.IsNullOrEmpty(record) ? 0 : record.Length, key, string.IsNullOrEmpty(key) ? 0 : key.Length);
            }
        }

        /// <summary>
        /// Non-throwing form of VerifyHandle's test, used by CloseFile.
        /// </summary>
        public static bool IsHandleValid(IntPtr file) => !file.Equals(IntPtr.Zero) && !file.Equals(_invalidHandle);

        #endregion Public Methods
    }
}
