/*
 * Wraps one open native file handle and exposes record reads, writes, key seeks and removals as
 * bool-returning calls, treating any non-negative native return as success. Both constructor paths
 * end in Initialize, which reads the file's limits, field separator and index descriptions once
 * and allocates a single read buffer of MaxBufferSize bytes that every Read(out string) reuses.
 * Key reads in GetKey depend on the index list gathered there. A failed write records its error
 * code on the handle, so Error reports it afterwards, and Dispose closes the handle once.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Sage.Pvx.File.Enums;
using Sage.Pvx.File.Interfaces;
using Sage.Pvx.File.Native;

namespace Sage.Pvx.File
{
    public class PvxBaseFile : IPvxBaseFile
    {
        private IList<PvxIndexInfo> _indexes;
        private IntPtr _handle;
        private byte[] _buffer;
        private bool _disposed;

        private PvxBaseFile()
        {
            ;
        }

        /// <summary>
        /// Native calls report failure with negative codes; zero and positive values, including
        /// byte counts, count as success.
        /// </summary>
        private static bool IsSuccess(int returnValue)
        {
            return returnValue >= 0;
        }

        /// <summary>
        /// Runs after _handle is set by either constructor. It also switches the shared environment
        /// to burst mode, which affects every file opened through that environment. Limits are
        /// cached here, while RecordCount is queried live.
        /// </summary>
        private void Initialize()
        {
            PvxEnvironment.BurstMode = true;
            IsExtended = NativeMethods.GetFileOption(Handle, (int) PvxFileOption.HasFullFunctionality).ToInt32() != 0;
            MaxBufferSize = NativeMethods.GetFileOption(Handle, (int) PvxFileOption.MaxBufferSize).ToInt32();
            MaxKeySize = NativeMethods.GetFileOption(Handle, (int) PvxFileOption.MaxKeySize).ToInt32();
            MaxRecordSize = NativeMethods.GetFileOption(Handle, (int) PvxFileOption.MaxRecordSize).ToInt32();

            // The separator arrives as one byte in the system default code page; it is converted
            // to UTF-8 and decoded so Seperator holds the char that record strings are split on.
            var rawSeperator = NativeMethods.GetFileOption(Handle, (int) PvxFileOption.Seperator).ToInt32();
            var si = Encoding.Convert(Encoding.Default, Encoding.UTF8, new[] {(byte) rawSeperator});
            var sc = Encoding.UTF8.GetChars(si, 0, si.Length);
            Seperator = sc[0];

            // _indexes stays null when the indexes cannot be described; GetKey indexes into this
            // list, so key reads need a file whose indexes were described.
            if (!NativeMethods.DescribeIndexes(_handle, out _indexes))
            {
                _indexes = null;
            }

            // The buffer is reused by every read, so each Read(out string) overwrites the bytes of
            // the previous one.
            _buffer = new byte[MaxBufferSize];
        }

        /// <summary>
        /// Closes the handle only on an explicit Dispose; _disposed is set in finally, so a
        /// CloseFile that throws is not retried by a second Dispose.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            if (!disposing || _disposed)
            {
                return;
            }
            try
            {
                NativeMethods.CloseFile(ref _handle);
            }
            finally
            {
                _disposed = true;
            }
        }

        /// <summary>
        /// Adopts a handle that is already open; FileName stays null on this path.
        /// </summary>
        public PvxBaseFile(IntPtr handle)
        {
            if (!NativeMethods.IsHandleValid(handle))
            {
                throw new ArgumentNullException("handle");
            }
            _handle = handle;
            Initialize();
        }

        /// <summary>
        /// The null password binds to the (string, string) overload, so the file opens ReadWrite
        /// with no password.
        /// </summary>
        public PvxBaseFile(string fileName) : this(fileName, null)
        {
            ;
        }

        public PvxBaseFile(string fileName, OpenMode mode) : this(fileName, null, mode)
        {
            ;
        }

        public PvxBaseFile(string fileName, string password) : this(fileName, password, OpenMode.ReadWrite)
        {
            ;
        }

        public PvxBaseFile(string fileName, string password, OpenMode mode)
        {
            if (string.IsNullOrEmpty(fileName))
            {
                throw new ArgumentNullException("fileName");
            }
            FileName = fileName;
            _handle = NativeMethods.OpenFile(PvxEnvironment.Handle, fileName, password, mode);
            Initialize();
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public bool Read(ReadMode mode)
        {
            var returnValue = NativeMethods.ReadFile(Handle, null, 0, mode);
            return IsSuccess(returnValue);
        }

        /// <summary>
        /// ReadFile returns the number of bytes placed in _buffer, or a negative code; the bytes
        /// are decoded with the default code page. On failure record is null, which PvxTable turns
        /// into all-null column values.
        /// </summary>
        public bool Read(out string record, ReadMode mode)
        {
            var valueSize = NativeMethods.ReadFile(Handle, _buffer, MaxBufferSize, mode);
            record = valueSize < 0 ? null : Encoding.Default.GetString(_buffer, 0, valueSize);
            return valueSize >= 0;
        }

        /// <summary>
        /// Reads key number keyNumber at the current record, sized by that index's KeySize, then
        /// trims padding after the last segment: with LastSegmentOffset 4 and key
        /// "AB\0\0XY\0\0\0\0", the first '\0' at or after 4 is at 6, giving "AB\0\0XY". Padding
        /// inside earlier segments is kept.
        /// </summary>
        public bool GetKey(out string key, int keyNumber = 0)
        {
            key = null;
            if (IsSuccess(NativeMethods.GetKey(Handle, out key, keyNumber, _indexes[keyNumber].KeySize)))
            {
                if (key.Length > _indexes[keyNumber].LastSegmentOffset)
                {
                    var position = key.IndexOf('\0', _indexes[keyNumber].LastSegmentOffset);
                    if (position > 0)
                    {
                        key = key.Substring(0, position);
                    }
                }
                return true;
            }
            return false;
        }

        public uint GetPos()
        {
            return NativeMethods.GetPos(Handle);
        }

        public bool SetPos(uint address)
        {
            var returnValue = NativeMethods.SetPos(Handle, address);
            return IsSuccess(returnValue);
        }

        public bool Remove(string key)
        {
            var returnValue = NativeMethods.RemoveFile(Handle, key);
            return IsSuccess(returnValue);
        }

        public bool Seek(string key, int keyNumber = -1)
        {
            var returnValue = NativeMethods.SeekFile(Handle, key, keyNumber);
            return IsSuccess(returnValue);
        }

        /// <summary>
        /// On a negative return the code is stored through the Error setter before returning, which
        /// is where PvxTable's failure exceptions get their code.
        /// </summary>
        public bool Write(string record, string key = null)
        {
            var returnValue = NativeMethods.WriteFile(Handle, record, key);
            if (returnValue < 0)
            {
                Error = (ErrorCode) returnValue;
            }
            return IsSuccess(returnValue);
        }

        public char Seperator { get; private set; }

        public IntPtr Handle
        {
            get
            {
                return _handle;
            }
        }

        public IList<PvxIndexInfo> Indexes
        {
            get
            {
                return _indexes;
            }
        }

        public bool IsExtended { get; private set; }

        public int MaxRecordSize { get; private set; }

        /// <summary>
        /// Asked of the native file on each access rather than cached in Initialize, so it reflects
        /// records added or removed since opening.
        /// </summary>
        public int RecordCount
        {
            get
            {
                return NativeMethods.GetFileOption(Handle, (int) PvxFileOption.FilesRecords).ToInt32();
            }
        }

        public int MaxKeySize { get; private set; }

        public int MaxBufferSize { get; private set; }

        public string FileName { get; }

        /// <summary>
        /// The setter stores the code as the LastError mode on this file's handle; the getter asks
        /// the native layer for the file's error.
        /// </summary>
        public ErrorCode Error
        {
            get
            {
                return NativeMethods.GetFileError(Handle);
            }
            set
            {
                NativeMethods.SetEnvironmentMode(Handle,
                    (int) PvxEnvironmentMode.LastError, new IntPtr((int) value));
            }
        }
    }
}
