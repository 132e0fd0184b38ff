// Stands in for the ADO Recordset library (ADOR, the recordset-only type library of Microsoft ActiveX
// Data Objects). ADOR's Recordset is the same object as ADODB's, so its types are interfaces that
// ADODB's classes implement, and "New ADOR.Recordset" makes an ADODB.Recordset. They live in this
// assembly because each side names the other; the ADOR assembly forwards them here.
using System.Runtime.InteropServices;

namespace ADOR
{
    public enum ObjectStateEnum { adStateClosed = 0, adStateOpen = 1 }
    public enum CursorTypeEnum { adOpenUnspecified = -1, adOpenForwardOnly = 0, adOpenKeyset = 1, adOpenDynamic = 2, adOpenStatic = 3 }
    public enum LockTypeEnum { adLockUnspecified = -1, adLockReadOnly = 1, adLockPessimistic = 2, adLockOptimistic = 3, adLockBatchOptimistic = 4 }
    public enum AffectEnum { adAffectCurrent = 1, adAffectGroup = 2, adAffectAll = 3 }
    public enum FilterGroupEnum { adFilterNone = 0, adFilterPendingRecords = 1, adFilterAffectedRecords = 2, adFilterFetchedRecords = 3 }
    public enum FieldAttributeEnum { adFldUnspecified = -1, adFldUpdatable = 4, adFldIsNullable = 32, adFldMayBeNull = 64 }
    public enum DataTypeEnum
    {
        adEmpty = 0, adSmallInt = 2, adInteger = 3, adSingle = 4, adDouble = 5, adCurrency = 6, adDate = 7, adBoolean = 11,
        adVariant = 12, adTinyInt = 16, adBigInt = 20, adChar = 129, adWChar = 130, adNumeric = 131, adDBDate = 133,
        adDBTimeStamp = 135, adVarChar = 200, adLongVarChar = 201, adVarWChar = 202, adLongVarWChar = 203, adLongVarBinary = 205
    }

    public interface Field
    {
        string Name { get; }
        object Value { get; set; }
        ADODB.DataTypeEnum Type { get; }
        int DefinedSize { get; set; }
        int Attributes { get; set; }
        int ActualSize { get; }
        byte Precision { get; set; }
        byte NumericScale { get; set; }
        object OriginalValue { get; }
    }

    public interface _Recordset
    {
        ADODB.Fields Fields { get; }
        object this[object Index] { get; set; }
        int State { get; }
        bool EOF { get; }
        bool BOF { get; }
        int RecordCount { get; }
        int AbsolutePosition { get; set; }
        object Bookmark { get; set; }
        object Filter { get; set; }
        string Sort { get; set; }
        string Source { get; set; }
        string DataMember { get; set; }
        object ActiveConnection { get; set; }
        ADODB.CursorTypeEnum CursorType { get; set; }
        ADODB.LockTypeEnum LockType { get; set; }
        ADODB.CursorLocationEnum CursorLocation { get; set; }
        ADODB.EditModeEnum EditMode { get; }
        ADODB.Properties Properties { get; }
        void Open(object Source = null, object ActiveConnection = null, ADODB.CursorTypeEnum CursorType = ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum LockType = ADODB.LockTypeEnum.adLockUnspecified, int Options = -1);
        void Close();
        void MoveFirst();
        void MoveLast();
        void MoveNext();
        void MovePrevious();
        void Move(int NumRecords, object Start = null);
        void Find(string Criteria, int SkipRecords = 0, ADODB.SearchDirectionEnum SearchDirection = ADODB.SearchDirectionEnum.adSearchForward, object Start = null);
        void AddNew(object FieldList = null, object Values = null);
        void Update(object Fields = null, object Values = null);
        void UpdateBatch(ADODB.AffectEnum AffectRecords = ADODB.AffectEnum.adAffectAll);
        void CancelUpdate();
        void CancelBatch(ADODB.AffectEnum AffectRecords = ADODB.AffectEnum.adAffectAll);
        void Delete(ADODB.AffectEnum AffectRecords = ADODB.AffectEnum.adAffectCurrent);
        void Requery(int Options = -1);
        ADODB.Recordset Clone(ADODB.LockTypeEnum LockType = ADODB.LockTypeEnum.adLockUnspecified);
        object GetRows(int Rows = -1, object Start = null, object Fields = null);
        string GetString(ADODB.StringFormatEnum StringFormat = ADODB.StringFormatEnum.adClipString, int NumRows = -1, string ColumnDelimeter = "\t", string RowDelimeter = "\r", string NullExpr = "");
        void Save(object Destination = null, ADODB.PersistFormatEnum PersistFormat = ADODB.PersistFormatEnum.adPersistADTG);
    }

    [ComImport, Guid("00000535-0000-0010-8000-00AA006D2EA4"), CoClass(typeof(ADODB.Recordset))]
    public interface Recordset : _Recordset { }
}
