// Stands in for the ADO Recordset (ADODB.Recordset, Microsoft ActiveX Data Objects): a client-side
// cursor that holds the rows of its query (read through System.Data.Odbc) or of fields appended by
// the caller, moves, filters, sorts, finds, clones, adds, changes and deletes rows, and writes the
// changes back to the table they came from.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Linq;
using System.Runtime.InteropServices;

namespace ADODB
{
    internal class FieldDef
    {
        public string Name, BaseColumn, BaseTable;
        public DataTypeEnum Type;
        public int DefinedSize, Attributes;
        public byte Precision, NumericScale;
        public bool IsKey, IsAutoIncrement;
    }

    internal class Row
    {
        private static int sNextId;
        public readonly int Id = ++sNextId;
        public object[] Values, Original;
        public bool IsNew, IsDeleted;
        public bool Pending => IsNew || IsDeleted || Original != null;
    }

    // The rows and their layout; a Clone shares them with the recordset it was made from.
    internal class RowSet
    {
        public List<FieldDef> Defs = new List<FieldDef>();
        public List<Row> Rows = new List<Row>();
    }

    [ProgId("ADODB.Recordset")]
    public class Recordset : ADOR.Recordset
    {
        internal RowSet mData = new RowSet();
        private List<Row> mView = new List<Row>();
        private int mPos;
        private bool mOpen;
        private Connection mConn;
        private object mFilter = 0;
        private string mSort = "";
        private CommandTypeEnum mCmdType;
        private Command mCommand;
        private Queue<Recordset> mMore = new Queue<Recordset>();
        private Fields mFields;

        public Recordset() { mFields = new Fields(this); }

        public CursorTypeEnum CursorType { get; set; } = CursorTypeEnum.adOpenForwardOnly;
        public LockTypeEnum LockType { get; set; } = LockTypeEnum.adLockReadOnly;
        public CursorLocationEnum CursorLocation { get; set; } = CursorLocationEnum.adUseServer;
        public int MaxRecords { get; set; }
        public int CacheSize { get; set; } = 1;
        public int PageSize { get; set; } = 10;
        public string Source { get; set; } = "";
        public string DataMember { get; set; } = "";
        public Properties Properties { get; } = new Properties();
        public Fields Fields => mFields;
        public EditModeEnum EditMode { get; private set; }
        public int State => mOpen ? (int)ObjectStateEnum.adStateOpen : (int)ObjectStateEnum.adStateClosed;

        // The default member: rs("name") is the field, and rs("name") = value sets its value.
        public object this[object Index]
        {
            get => mFields[Index];
            set => mFields[Index].Value = value is Field f ? f.Value : value;
        }

        public object ActiveConnection
        {
            get => mConn;
            set
            {
                if (value is string s) { mConn = new Connection(); mConn.Open(s); }
                else mConn = value as Connection;
            }
        }

        // ---------- opening ----------

        public void Open(object Source = null, object ActiveConnection = null, CursorTypeEnum CursorType = CursorTypeEnum.adOpenUnspecified, LockTypeEnum LockType = LockTypeEnum.adLockUnspecified, int Options = -1)
        {
            if (mOpen) throw Connection.Raise(new Error(3705, "Operation is not allowed when the object is open."));
            if (CursorType != CursorTypeEnum.adOpenUnspecified) this.CursorType = CursorType;
            if (LockType != LockTypeEnum.adLockUnspecified) this.LockType = LockType;
            Source = Missing(Source) ? null : Source;
            ActiveConnection = Missing(ActiveConnection) ? null : ActiveConnection;
            if (Source is Stream stm) { Persist.Load(this, stm.ReadText(-1)); return; }
            if ((ActiveConnection is string p && p.IndexOf("MSPersist", StringComparison.OrdinalIgnoreCase) >= 0)
                || (Options != -1 && (Options & (int)CommandTypeEnum.adCmdFile) != 0))
            { Persist.Load(this, System.IO.File.ReadAllText(Convert.ToString(Source))); return; }
            if (Source is Command cmd)
            {
                mCommand = cmd;
                Load(cmd.ActiveConnection, cmd.CommandText, cmd.CommandType, cmd);
                return;
            }
            if (ActiveConnection != null) this.ActiveConnection = ActiveConnection;
            string src = Source == null ? "" : Convert.ToString(Source);
            if (src.Length == 0)
            {
                // A recordset made from appended fields, with no rows yet.
                mOpen = true; Requeried(); return;
            }
            if (mConn == null) throw Connection.Raise(new Error(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context."));
            var type = Options == -1 ? CommandTypeEnum.adCmdUnknown : (CommandTypeEnum)(Options & 0x3FF);
            Load(mConn, src, type, null);
        }

        private static bool Missing(object o) => o == null || o is System.Reflection.Missing || o is DBNull;

        // Runs the command and keeps its rows (and those of any further result sets for NextRecordset).
        internal int Load(Connection conn, string text, CommandTypeEnum type, Command command)
        {
            mConn = conn;
            Source = text;
            mCmdType = type;
            mCommand = command;
            conn.CheckOpen();
            string sql = text.Trim();
            bool isTable = type == CommandTypeEnum.adCmdTable || type == CommandTypeEnum.adCmdTableDirect
                || (type == CommandTypeEnum.adCmdUnknown && sql.IndexOfAny(new[] { ' ', '\t', '\r', '\n', '(' }) < 0 && !sql.StartsWith("{"));
            if (isTable) sql = "SELECT * FROM " + Quote(sql.Trim('[', ']'));
            else if (type == CommandTypeEnum.adCmdStoredProc)
                sql = "{call " + sql + (command != null && command.Parameters.Count > 0 ? "(" + string.Join(",", Enumerable.Repeat("?", command.Parameters.Count)) + ")" : "") + "}";
            int affected = -1;
            Error err = null;
            conn.Errors.Clear();
            try
            {
                using (var cmd = conn.NewCommand(sql))
                {
                    command?.Bind(cmd);
                    using (var rd = cmd.ExecuteReader(CommandBehavior.KeyInfo))
                    {
                        Recordset target = this;
                        do
                        {
                            if (rd.FieldCount > 0)
                            {
                                if (target == null) { target = new Recordset { mConn = conn, Source = text, CursorType = CursorType, LockType = LockType }; mMore.Enqueue(target); }
                                target.Fill(rd);
                                target = null;
                            }
                        } while (rd.NextResult());
                        affected = rd.RecordsAffected;
                        if (target == this) mOpen = false;
                    }
                    command?.ReadBack(cmd);
                }
            }
            catch (Exception ex) { err = conn.Fail(ex); }
            var status = err == null ? EventStatusEnum.adStatusOK : EventStatusEnum.adStatusErrorsOccurred;
            conn.FireExecuteComplete(affected, err, ref status, command, this);
            if (err != null) throw Connection.Raise(err);
            return affected;
        }

        private void Fill(OdbcDataReader rd)
        {
            mData = new RowSet();
            var schema = rd.GetSchemaTable();
            for (int i = 0; i < rd.FieldCount; i++)
            {
                DataRow s = schema?.Rows[i];
                var def = new FieldDef { Name = rd.GetName(i) };
                Type t = rd.GetFieldType(i);
                bool isLong = s != null && s["IsLong"] is bool l && l;
                int size = s != null && s["ColumnSize"] is int cs ? cs : 0;
                def.Type = TypeOf(t, isLong, size);
                def.DefinedSize = size;
                if (s != null)
                {
                    def.BaseColumn = s["BaseColumnName"] as string;
                    def.BaseTable = s["BaseTableName"] as string;
                    def.IsKey = s["IsKey"] is bool k && k;
                    def.IsAutoIncrement = s["IsAutoIncrement"] is bool a && a;
                    if (s["NumericPrecision"] is int np) def.Precision = (byte)Math.Min(255, np);
                    if (s["NumericScale"] is int ns) def.NumericScale = (byte)Math.Min(255, ns);
                    if (!(s["AllowDBNull"] is bool n) || n) def.Attributes |= (int)(FieldAttributeEnum.adFldIsNullable | FieldAttributeEnum.adFldMayBeNull);
                }
                def.Attributes |= (int)FieldAttributeEnum.adFldUpdatable;
                if (isLong) def.Attributes |= (int)FieldAttributeEnum.adFldLong;
                if (def.IsKey) def.Attributes |= (int)FieldAttributeEnum.adFldKeyColumn;
                mData.Defs.Add(def);
            }
            while (rd.Read() && (MaxRecords <= 0 || mData.Rows.Count < MaxRecords))
            {
                var vals = new object[rd.FieldCount];
                for (int i = 0; i < vals.Length; i++)
                {
                    try { vals[i] = rd.GetValue(i); }
                    catch (Exception) { vals[i] = rd.IsDBNull(i) ? (object)DBNull.Value : rd.GetString(i); }
                }
                mData.Rows.Add(new Row { Values = vals });
            }
            mOpen = true;
            mFilter = 0;
            Requeried();
        }

        internal static DataTypeEnum TypeOf(Type t, bool isLong, int size)
        {
            if (t == typeof(int)) return DataTypeEnum.adInteger;
            if (t == typeof(short)) return DataTypeEnum.adSmallInt;
            if (t == typeof(long)) return DataTypeEnum.adBigInt;
            if (t == typeof(byte)) return DataTypeEnum.adUnsignedTinyInt;
            if (t == typeof(sbyte)) return DataTypeEnum.adTinyInt;
            if (t == typeof(bool)) return DataTypeEnum.adBoolean;
            if (t == typeof(float)) return DataTypeEnum.adSingle;
            if (t == typeof(double)) return DataTypeEnum.adDouble;
            if (t == typeof(decimal)) return DataTypeEnum.adNumeric;
            if (t == typeof(DateTime)) return DataTypeEnum.adDBTimeStamp;
            if (t == typeof(TimeSpan)) return DataTypeEnum.adDBTime;
            if (t == typeof(Guid)) return DataTypeEnum.adGUID;
            if (t == typeof(byte[])) return isLong ? DataTypeEnum.adLongVarBinary : DataTypeEnum.adVarBinary;
            return isLong || size > 8000 ? DataTypeEnum.adLongVarChar : DataTypeEnum.adVarChar;
        }

        public void Close()
        {
            if (!mOpen) throw Connection.Raise(new Error(3704, "Operation is not allowed when the object is closed."));
            mOpen = false;
            mData = new RowSet { Defs = mData.Defs };
            mView.Clear();
            EditMode = EditModeEnum.adEditNone;
        }

        public void Requery(int Options = -1)
        {
            CheckOpen();
            if (mConn == null || string.IsNullOrEmpty(Source)) { Requeried(); return; }
            var filter = mFilter;
            mOpen = false;
            Load(mConn, Source, mCmdType, mCommand);
            if (!(filter is int f && f == 0)) Filter = filter;
        }

        public Recordset NextRecordset([Optional] ref object RecordsAffected)
        {
            return mMore.Count > 0 ? mMore.Dequeue() : null;
        }

        public Recordset Clone(LockTypeEnum LockType = LockTypeEnum.adLockUnspecified)
        {
            CheckOpen();
            var c = new Recordset { mData = mData, mConn = mConn, mOpen = true, Source = Source, mCmdType = mCmdType, CursorType = CursorType, CursorLocation = CursorLocation };
            c.LockType = LockType == LockTypeEnum.adLockUnspecified ? this.LockType : LockType;
            foreach (Property p in Properties) c.Properties[p.Name].Value = p.Value;
            c.Requeried();
            return c;
        }

        // ---------- position ----------

        internal Row Current => mPos >= 0 && mPos < mView.Count ? mView[mPos] : null;

        internal Row CurrentOrFail()
        {
            var r = Current;
            if (r == null || (r.IsDeleted && EditMode != EditModeEnum.adEditNone)) throw Connection.Raise(new Error(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."));
            if (r.IsDeleted) throw Connection.Raise(new Error(-2147217885, "A given HROW referred to a hard- or soft-deleted row."));
            return r;
        }

        public bool EOF { get { CheckOpen(); return mView.Count == 0 || mPos >= mView.Count; } }
        public bool BOF { get { CheckOpen(); return mView.Count == 0 || mPos < 0; } }
        public int RecordCount { get { CheckOpen(); return mView.Count(r => !r.IsDeleted); } }

        public int AbsolutePosition
        {
            get
            {
                if (mView.Count == 0) return (int)PositionEnum.adPosUnknown;
                if (mPos < 0) return (int)PositionEnum.adPosBOF;
                if (mPos >= mView.Count) return (int)PositionEnum.adPosEOF;
                return mPos + 1;
            }
            set { LeaveRow(); mPos = value - 1; }
        }

        public object Bookmark
        {
            get => (double)CurrentOrFail().Id;
            set
            {
                LeaveRow();
                int id = Convert.ToInt32(value);
                int i = mView.FindIndex(r => r.Id == id);
                if (i < 0) throw Connection.Raise(new Error(3001, "Arguments are of the wrong type, are out of acceptable range, or are in conflict with one another."));
                mPos = i;
            }
        }

        public void MoveFirst() { LeaveRow(); mPos = 0; }
        public void MoveLast() { LeaveRow(); mPos = mView.Count - 1; }

        public void MoveNext()
        {
            if (EOF) throw Connection.Raise(new Error(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."));
            if (!LeaveRow()) mPos++;
        }

        public void MovePrevious()
        {
            if (BOF) throw Connection.Raise(new Error(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."));
            LeaveRow();
            mPos--;
        }

        public void Move(int NumRecords, object Start = null)
        {
            LeaveRow();
            int from = Missing(Start) ? mPos : (Convert.ToInt32(Start) == (int)BookmarkEnum.adBookmarkFirst ? 0 : Convert.ToInt32(Start) == (int)BookmarkEnum.adBookmarkLast ? mView.Count - 1 : mPos);
            mPos = Math.Max(-1, Math.Min(mView.Count, from + NumRecords));
        }

        // Finishes an edit in progress and drops a deleted current row from the view; true when
        // the row was dropped, so the next row already stands at the position.
        private bool LeaveRow()
        {
            CheckOpen();
            if (EditMode == EditModeEnum.adEditInProgress || EditMode == EditModeEnum.adEditAdd) Update();
            var r = Current;
            if (r != null && r.IsDeleted) { mView.RemoveAt(mPos); return true; }
            return false;
        }

        private void CheckOpen()
        {
            if (!mOpen) throw Connection.Raise(new Error(3704, "Operation is not allowed when the object is closed."));
        }

        // ---------- filter, sort, find ----------

        public object Filter
        {
            get => mFilter;
            set
            {
                LeaveRow();
                mFilter = value ?? 0;
                Requeried();
            }
        }

        public string Sort
        {
            get => mSort;
            set { LeaveRow(); mSort = value ?? ""; Requeried(); }
        }

        // Builds the view from the rows, the filter and the sort, and stands on the first row.
        private void Requeried()
        {
            IEnumerable<Row> rows = mData.Rows.Where(r => !r.IsDeleted);
            if (mFilter is string s && s.Trim().Length > 0)
            {
                var crit = Criteria.Parse(s, this);
                rows = rows.Where(crit);
            }
            else if (mFilter is Array a)
            {
                var ids = new HashSet<int>(a.Cast<object>().Select(Convert.ToInt32));
                rows = rows.Where(r => ids.Contains(r.Id));
            }
            else if (!(mFilter is string))
            {
                switch ((FilterGroupEnum)Convert.ToInt32(mFilter))
                {
                    case FilterGroupEnum.adFilterNone: case FilterGroupEnum.adFilterFetchedRecords: break;
                    case FilterGroupEnum.adFilterPendingRecords: case FilterGroupEnum.adFilterAffectedRecords:
                        rows = mData.Rows.Where(r => r.Pending); break;
                    default: rows = Enumerable.Empty<Row>(); break;
                }
            }
            var list = rows.ToList();
            if (mSort.Trim().Length > 0)
            {
                IOrderedEnumerable<Row> ordered = null;
                foreach (string part in mSort.Split(','))
                {
                    string p = part.Trim();
                    bool desc = p.EndsWith(" DESC", StringComparison.OrdinalIgnoreCase);
                    if (desc || p.EndsWith(" ASC", StringComparison.OrdinalIgnoreCase)) p = p.Substring(0, p.LastIndexOf(' ')).Trim();
                    int ord = mFields.Ordinal(p.Trim('[', ']'));
                    Func<Row, object> key = r => r.Values[ord];
                    ordered = ordered == null
                        ? (desc ? list.OrderByDescending(key, Criteria.Comparer) : list.OrderBy(key, Criteria.Comparer))
                        : (desc ? ordered.ThenByDescending(key, Criteria.Comparer) : ordered.ThenBy(key, Criteria.Comparer));
                }
                list = ordered.ToList();
            }
            mView = list;
            mPos = 0;
        }

        public void Find(string Criteria, int SkipRecords = 0, SearchDirectionEnum SearchDirection = SearchDirectionEnum.adSearchForward, object Start = null)
        {
            LeaveRow();
            var match = ADODB.Criteria.Parse(Criteria, this);
            int step = SearchDirection == SearchDirectionEnum.adSearchBackward ? -1 : 1;
            int i = mPos;
            if (!Missing(Start))
            {
                int b = Convert.ToInt32(Start);
                i = b == (int)BookmarkEnum.adBookmarkFirst ? 0 : b == (int)BookmarkEnum.adBookmarkLast ? mView.Count - 1 : Math.Max(0, mView.FindIndex(r => r.Id == b));
            }
            for (i += SkipRecords * step; i >= 0 && i < mView.Count; i += step)
                if (match(mView[i])) { mPos = i; return; }
            mPos = step > 0 ? mView.Count : -1;
        }

        // ---------- changes ----------

        public void AddNew(object FieldList = null, object Values = null)
        {
            LeaveRow();
            var row = new Row { Values = Enumerable.Repeat((object)DBNull.Value, mData.Defs.Count).ToArray(), IsNew = true };
            mData.Rows.Add(row);
            mView.Add(row);
            mPos = mView.Count - 1;
            EditMode = EditModeEnum.adEditAdd;
            if (!Missing(FieldList)) Update(FieldList, Values);
        }

        internal void SetValue(int ord, object value)
        {
            var row = CurrentOrFail();
            if (EditMode == EditModeEnum.adEditNone)
            {
                if (!row.IsNew && row.Original == null) row.Original = (object[])row.Values.Clone();
                EditMode = EditModeEnum.adEditInProgress;
            }
            row.Values[ord] = Coerce(value, mData.Defs[ord].Type);
        }

        internal static object Coerce(object v, DataTypeEnum t)
        {
            if (v == null || v is DBNull || v is System.Reflection.Missing) return DBNull.Value;
            if (v is Field f) v = f.Value;
            try
            {
                switch (t)
                {
                    case DataTypeEnum.adInteger: case DataTypeEnum.adUnsignedSmallInt: return Convert.ToInt32(v);
                    case DataTypeEnum.adSmallInt: case DataTypeEnum.adUnsignedTinyInt: return Convert.ToInt16(v);
                    case DataTypeEnum.adTinyInt: return Convert.ToSByte(v);
                    case DataTypeEnum.adBigInt: case DataTypeEnum.adUnsignedInt: case DataTypeEnum.adUnsignedBigInt: return Convert.ToInt64(v);
                    case DataTypeEnum.adSingle: return Convert.ToSingle(v);
                    case DataTypeEnum.adDouble: return Convert.ToDouble(v);
                    case DataTypeEnum.adCurrency: case DataTypeEnum.adDecimal: case DataTypeEnum.adNumeric: case DataTypeEnum.adVarNumeric: return Convert.ToDecimal(v);
                    case DataTypeEnum.adBoolean: return Convert.ToBoolean(v);
                    case DataTypeEnum.adDate: case DataTypeEnum.adDBDate: case DataTypeEnum.adDBTimeStamp: return Convert.ToDateTime(v);
                    case DataTypeEnum.adBSTR: case DataTypeEnum.adChar: case DataTypeEnum.adWChar: case DataTypeEnum.adVarChar:
                    case DataTypeEnum.adVarWChar: case DataTypeEnum.adLongVarChar: case DataTypeEnum.adLongVarWChar:
                        return v is byte[] b ? System.Text.Encoding.Unicode.GetString(b) : Convert.ToString(v);
                    default: return v;
                }
            }
            catch (Exception ex) when (ex is FormatException || ex is InvalidCastException || ex is OverflowException)
            {
                throw Connection.Raise(new Error(-2147217887, "Multiple-step operation generated errors. Check each status value."));
            }
        }

        public void Update(object Fields = null, object Values = null)
        {
            var row = CurrentOrFail();
            if (!Missing(Fields))
            {
                if (Fields is Array names)
                {
                    var vals = ((Array)Values).Cast();
                    var ns = names.Cast();
                    for (int i = 0; i < ns.Length; i++) SetValue(mFields.Ordinal(ns[i]), vals[i]);
                }
                else SetValue(mFields.Ordinal(Fields), Values);
            }
            if (EditMode == EditModeEnum.adEditNone) { EditMode = EditModeEnum.adEditInProgress; }
            EditMode = EditModeEnum.adEditNone;
            if (Immediate) Write(row);
        }

        public void CancelUpdate()
        {
            var row = Current;
            if (row == null) return;
            if (EditMode == EditModeEnum.adEditAdd) { mData.Rows.Remove(row); mView.Remove(row); mPos = Math.Min(mPos, mView.Count); }
            else if (EditMode == EditModeEnum.adEditInProgress && row.Original != null) { row.Values = row.Original; row.Original = null; }
            EditMode = EditModeEnum.adEditNone;
        }

        public void Delete(AffectEnum AffectRecords = AffectEnum.adAffectCurrent)
        {
            var rows = AffectRecords == AffectEnum.adAffectCurrent ? new List<Row> { CurrentOrFail() } : mView.ToList();
            EditMode = EditModeEnum.adEditNone;
            foreach (var row in rows)
            {
                if (row.IsNew) { mData.Rows.Remove(row); row.IsDeleted = true; continue; }
                row.IsDeleted = true;
                if (Immediate) Write(row);
            }
        }

        public void UpdateBatch(AffectEnum AffectRecords = AffectEnum.adAffectAll)
        {
            if (EditMode != EditModeEnum.adEditNone) Update();
            var rows = AffectRecords == AffectEnum.adAffectCurrent ? new List<Row> { Current } : mData.Rows.ToList();
            foreach (var row in rows.Where(r => r != null && r.Pending)) Write(row);
        }

        public void CancelBatch(AffectEnum AffectRecords = AffectEnum.adAffectAll)
        {
            CancelUpdate();
            foreach (var row in mData.Rows.ToList())
            {
                if (row.IsNew) mData.Rows.Remove(row);
                else { if (row.Original != null) row.Values = row.Original; row.Original = null; row.IsDeleted = false; }
            }
            Requeried();
        }

        // Changes go to the database at once unless the lock type keeps them for UpdateBatch; a
        // read-only or disconnected recordset keeps them itself.
        private bool Immediate => LockType == LockTypeEnum.adLockOptimistic || LockType == LockTypeEnum.adLockPessimistic;

        private void Write(Row row)
        {
            if (mConn != null && mConn.State == (int)ObjectStateEnum.adStateOpen && !string.IsNullOrEmpty(Source) && LockType != LockTypeEnum.adLockReadOnly)
                RowWriter.Write(this, mConn, row);
            row.Original = null;
            row.IsNew = false;
            if (row.IsDeleted) mData.Rows.Remove(row);
        }

        internal string BaseTable()
        {
            var unique = Properties["Unique Table"].Value as string;
            if (!string.IsNullOrEmpty(unique)) return unique;
            var tables = mData.Defs.Select(d => d.BaseTable).Where(t => !string.IsNullOrEmpty(t)).Distinct(StringComparer.OrdinalIgnoreCase).ToList();
            if (tables.Count == 1) return tables[0];
            string src = (Source ?? "").Trim();
            var m = System.Text.RegularExpressions.Regex.Match(src, @"^(?:SELECT\s.+?\sFROM\s+)?(\[[^\]]+\]|[\w.]+)\s*(?:$|WHERE\s|ORDER\s)", System.Text.RegularExpressions.RegexOptions.IgnoreCase | System.Text.RegularExpressions.RegexOptions.Singleline);
            if (m.Success) return m.Groups[1].Value.Trim('[', ']');
            throw Connection.Raise(new Error(-2147467259, "Insufficient base table information for updating or refreshing."));
        }

        internal static string Quote(string name) => "[" + name + "]";

        // ---------- reading out ----------

        public object GetRows(int Rows = -1, object Start = null, object Fields = null)
        {
            LeaveRow();
            if (!Missing(Start)) Move(0, Start);
            int[] ords = Missing(Fields) ? Enumerable.Range(0, mData.Defs.Count).ToArray()
                : Fields is Array a ? a.Cast().Select(mFields.Ordinal).ToArray() : new[] { mFields.Ordinal(Fields) };
            var take = new List<Row>();
            while (mPos >= 0 && mPos < mView.Count && (Rows < 0 || take.Count < Rows)) take.Add(mView[mPos++]);
            if (take.Count == 0) throw Connection.Raise(new Error(3021, "Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record."));
            var result = new object[ords.Length, take.Count];
            for (int r = 0; r < take.Count; r++)
                for (int c = 0; c < ords.Length; c++) result[c, r] = take[r].Values[ords[c]];
            return result;
        }

        public string GetString(StringFormatEnum StringFormat = StringFormatEnum.adClipString, int NumRows = -1, string ColumnDelimeter = "\t", string RowDelimeter = "\r", string NullExpr = "")
        {
            LeaveRow();
            var sb = new System.Text.StringBuilder();
            int n = 0;
            while (mPos >= 0 && mPos < mView.Count && (NumRows < 0 || n < NumRows))
            {
                var row = mView[mPos++]; n++;
                sb.Append(string.Join(ColumnDelimeter, row.Values.Select(v => v is DBNull ? NullExpr : Convert.ToString(v)))).Append(RowDelimeter);
            }
            return sb.ToString();
        }

        public void Save(object Destination = null, PersistFormatEnum PersistFormat = PersistFormatEnum.adPersistADTG)
        {
            CheckOpen();
            string xml = Persist.ToXml(this);
            if (Destination is Stream s)
            {
                if (s.State == (int)ObjectStateEnum.adStateClosed) s.Open();
                int at = s.Position;
                s.WriteText(xml);
                s.Position = at;
            }
            else System.IO.File.WriteAllText(Convert.ToString(Destination), xml);
        }

        internal List<FieldDef> Defs => mData.Defs;
        internal IEnumerable<Row> AllRows => mData.Rows;
        internal List<Row> View => mView;
        internal bool IsOpen { get => mOpen; set { mOpen = value; if (value) Requeried(); } }
    }

    // The class the type library names for the Recordset coclass.
    public class RecordsetClass : Recordset { }
}
