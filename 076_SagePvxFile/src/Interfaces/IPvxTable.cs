/*
 * Cursor over a table: move first, previous, next or last, or seek by key on a numbered index. Bof
 * and Eof mark the ends, Row holds the current row, and Bookmark is a settable string; it is also
 * enumerable over rows and disposable.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Sage.Pvx.File.Enums;

namespace Sage.Pvx.File.Interfaces {
    public interface IPvxTable : IDisposable, IEnumerable<IPvxDataRow> {
        bool Lock();
        bool Unlock();

        bool MoveFirst();
        bool MovePrevious();
        bool MoveNext();
        bool MoveLast();

        String GetKeyValue(int key);
        String GetRawRecord();

        bool Seek(string value, int keyNumber=-1);
        
        string TableName { get; }
        IPvxKeys Keys { get; }
        string PrimaryKey { get; }
        string Bookmark { get; set;}
        bool Bof { get; }
        bool Eof { get; }
        IPvxDataRow Row { get; }
        DataColumnCollection Columns { get; }
    }
}
