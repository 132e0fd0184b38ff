// Stands in for the ADO Fields collection and Field object (ADODB.Fields, ADODB.Field): the columns
// of a Recordset, each reading and writing its value in the current row.
using System;
using System.Collections;
using System.Linq;

namespace ADODB
{
    public class Fields : IEnumerable
    {
        private readonly Recordset mRs;
        internal Fields(Recordset rs) { mRs = rs; }

        public int Count => mRs.Defs.Count;

        public Field this[object Index] => new Field(mRs, Ordinal(Index));

        internal int Ordinal(object index)
        {
            if (index is Field f) index = f.Name;
            if (index is string name)
            {
                int i = mRs.Defs.FindIndex(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase));
                if (i >= 0) return i;
            }
            else if (index != null && !(index is DBNull))
            {
                int i = Convert.ToInt32(index);
                if (i >= 0 && i < mRs.Defs.Count) return i;
            }
            throw Connection.Raise(new Error(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal."));
        }

        public void Append(string Name, DataTypeEnum Type, int DefinedSize = 0, FieldAttributeEnum Attrib = FieldAttributeEnum.adFldUnspecified, object FieldValue = null)
        {
            if (mRs.IsOpen && mRs.Defs.Count > 0 && mRs.AllRows.Any()) throw Connection.Raise(new Error(3219, "Operation is not allowed in this context."));
            if (mRs.Defs.Exists(d => string.Equals(d.Name, Name, StringComparison.OrdinalIgnoreCase))) throw Connection.Raise(new Error(3367, "Object is already in collection. Cannot append."));
            int attr = Attrib == FieldAttributeEnum.adFldUnspecified ? 0 : (int)Attrib;
            mRs.Defs.Add(new FieldDef { Name = Name, Type = Type, DefinedSize = DefinedSize, Attributes = attr | (int)FieldAttributeEnum.adFldUpdatable });
        }

        public void Delete(object Index) => mRs.Defs.RemoveAt(Ordinal(Index));
        public void Refresh() { }

        public IEnumerator GetEnumerator() => Enumerable.Range(0, Count).Select(i => new Field(mRs, i)).GetEnumerator();
    }

    public class Field : ADOR.Field, IConvertible
    {
        private readonly Recordset mRs;
        private readonly int mOrd;
        internal Field(Recordset rs, int ord) { mRs = rs; mOrd = ord; }
        private FieldDef Def => mRs.Defs[mOrd];

        public string Name => Def.Name;
        public DataTypeEnum Type => Def.Type;
        public int DefinedSize { get => Def.DefinedSize; set => Def.DefinedSize = value; }
        public int Attributes { get => Def.Attributes; set => Def.Attributes = value; }
        public byte Precision { get => Def.Precision; set => Def.Precision = value; }
        public byte NumericScale { get => Def.NumericScale; set => Def.NumericScale = value; }
        public Properties Properties { get; } = new Properties();

        public object Value
        {
            get => mRs.CurrentOrFail().Values[mOrd];
            set => mRs.SetValue(mOrd, value);
        }

        public object OriginalValue { get { var r = mRs.CurrentOrFail(); return (r.Original ?? r.Values)[mOrd]; } }
        public object UnderlyingValue => OriginalValue;

        public int ActualSize
        {
            get
            {
                object v = Value;
                return v is DBNull ? 0 : v is byte[] b ? b.Length : v is string s ? s.Length : Def.DefinedSize;
            }
        }

        // GetChunk reads a long value piece by piece from where the last call stopped; a new row
        // starts again at the beginning.
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<Row, int[]> sOffsets = new System.Runtime.CompilerServices.ConditionalWeakTable<Row, int[]>();

        public object GetChunk(int Length)
        {
            var row = mRs.CurrentOrFail();
            int[] offs = sOffsets.GetValue(row, r => new int[r.Values.Length]);
            object v = row.Values[mOrd];
            if (v is DBNull) return DBNull.Value;
            int at = offs[mOrd];
            if (v is byte[] b)
            {
                int n = Math.Max(0, Math.Min(Length, b.Length - at));
                offs[mOrd] = at + n;
                if (n == 0) return DBNull.Value;
                var part = new byte[n]; Array.Copy(b, at, part, 0, n); return part;
            }
            string s = Convert.ToString(v);
            int len = Math.Max(0, Math.Min(Length, s.Length - at));
            offs[mOrd] = at + len;
            return len == 0 ? (object)DBNull.Value : s.Substring(at, len);
        }

        public void AppendChunk(object Data)
        {
            object v = mRs.CurrentOrFail().Values[mOrd];
            if (Data is byte[] add)
            {
                var old = v as byte[] ?? new byte[0];
                var all = new byte[old.Length + add.Length];
                old.CopyTo(all, 0); add.CopyTo(all, old.Length);
                mRs.SetValue(mOrd, all);
            }
            else mRs.SetValue(mOrd, (v is DBNull ? "" : Convert.ToString(v)) + Convert.ToString(Data));
        }

        public override string ToString() => Convert.ToString(Value);

        // Visual Basic's conversions and operators read a field as its value, as they do through COM.
        private IConvertible V => Value as IConvertible ?? (IConvertible)ToString();
        TypeCode IConvertible.GetTypeCode() => V.GetTypeCode();
        bool IConvertible.ToBoolean(IFormatProvider p) => V.ToBoolean(p);
        byte IConvertible.ToByte(IFormatProvider p) => V.ToByte(p);
        char IConvertible.ToChar(IFormatProvider p) => V.ToChar(p);
        DateTime IConvertible.ToDateTime(IFormatProvider p) => V.ToDateTime(p);
        decimal IConvertible.ToDecimal(IFormatProvider p) => V.ToDecimal(p);
        double IConvertible.ToDouble(IFormatProvider p) => V.ToDouble(p);
        short IConvertible.ToInt16(IFormatProvider p) => V.ToInt16(p);
        int IConvertible.ToInt32(IFormatProvider p) => V.ToInt32(p);
        long IConvertible.ToInt64(IFormatProvider p) => V.ToInt64(p);
        sbyte IConvertible.ToSByte(IFormatProvider p) => V.ToSByte(p);
        float IConvertible.ToSingle(IFormatProvider p) => V.ToSingle(p);
        string IConvertible.ToString(IFormatProvider p) => V.ToString(p);
        object IConvertible.ToType(Type t, IFormatProvider p) => V.ToType(t, p);
        ushort IConvertible.ToUInt16(IFormatProvider p) => V.ToUInt16(p);
        uint IConvertible.ToUInt32(IFormatProvider p) => V.ToUInt32(p);
        ulong IConvertible.ToUInt64(IFormatProvider p) => V.ToUInt64(p);
    }
}
