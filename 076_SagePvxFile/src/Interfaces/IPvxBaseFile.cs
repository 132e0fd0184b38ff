/*
 * Contract for a record file: read in a ReadMode direction, seek by key on a numbered index, get
 * and set a numeric position, write and remove records, and report file metadata. Most operations
 * return bool, and an ErrorCode sits in the settable Error property.
 */
using System;
using System.Collections.Generic;
using Sage.Pvx.File.Enums;
using Sage.Pvx.File.Native;

namespace Sage.Pvx.File.Interfaces {
    public interface IPvxBaseFile : IDisposable {
        bool Read(ReadMode mode);
        bool Read(out string record, ReadMode mode);
        bool GetKey(out string key, int keyNumber);
        uint GetPos();
        bool SetPos(uint address);
        bool Seek(string key, int keyNumber=-1);
        bool Remove(string key);
        bool Write(string record, string key=null);

        char Seperator { get; }
        bool IsExtended { get; }
        IntPtr Handle { get; }
        IList<PvxIndexInfo> Indexes { get; }
        int MaxRecordSize { get; }
        int RecordCount { get; }
        int MaxKeySize { get; }
        int MaxBufferSize { get; }
        ErrorCode Error { get; set; }
        string FileName { get; }
    }
}
