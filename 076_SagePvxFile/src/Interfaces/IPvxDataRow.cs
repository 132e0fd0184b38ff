/*
 * A table row: values read and written by column, name or index, with IsNull checks, key values,
 * raw record text, a RowState, and accept, cancel, delete or mark-modified operations.
 */
using Sage.Pvx.File.Enums;

namespace Sage.Pvx.File.Interfaces {
    public interface IPvxDataRow {
        void AcceptChanges();
        void CancelEdit();
        void Delete();
        bool IsNull(System.Data.DataColumn column);
        bool IsNull(int columnIndex);
        bool IsNull(string columnName);

        string KeyValue(int index);

        void SetModified();

        object this[System.Data.DataColumn column] { get; set; }
        object this[string columnName] { get; set; }
        object this[int columnIndex] { get; set; }

        IPvxTable Table { get;}
        string RawRecord { get; }
        RowState RowState { get;}
    }
}
