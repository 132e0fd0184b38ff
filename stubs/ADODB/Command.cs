// Stands in for the ADO Command and its Parameters (ADODB.Command, ADODB.Parameter): a SQL text or
// stored procedure run over ODBC with "?" parameters, output values read back after it ran.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Runtime.InteropServices;

namespace ADODB
{
    [ProgId("ADODB.Command")]
    public class Command
    {
        public Connection ActiveConnection { get; set; }
        public string CommandText { get; set; } = "";
        public CommandTypeEnum CommandType { get; set; } = CommandTypeEnum.adCmdUnknown;
        public int CommandTimeout { get; set; } = 30;
        public bool Prepared { get; set; }
        public string Name { get; set; } = "";
        public Parameters Parameters { get; } = new Parameters();
        public Properties Properties { get; } = new Properties();

        public Parameter CreateParameter(string Name = "", DataTypeEnum Type = DataTypeEnum.adEmpty, ParameterDirectionEnum Direction = ParameterDirectionEnum.adParamInput, int Size = 0, object Value = null)
            => new Parameter { Name = Name, Type = Type, Direction = Direction, Size = Size, Value = Value ?? DBNull.Value };

        public Recordset Execute([Optional] ref object RecordsAffected, object Parameters = null, int Options = -1)
        {
            if (ActiveConnection == null) throw Connection.Raise(new Error(3709, "The connection cannot be used to perform this operation. It is either closed or invalid in this context."));
            if (Parameters is Array values)
                for (int i = 0; i < values.Length && i < this.Parameters.Count; i++) this.Parameters[i].Value = values.GetValue(i);
            var rs = new Recordset();
            RecordsAffected = rs.Load(ActiveConnection, CommandText, CommandType, this);
            return rs;
        }

        internal void Bind(OdbcCommand cmd)
        {
            foreach (Parameter p in Parameters)
            {
                var op = new OdbcParameter { ParameterName = p.Name, Value = p.Value ?? DBNull.Value };
                switch (p.Direction)
                {
                    case ParameterDirectionEnum.adParamOutput: op.Direction = System.Data.ParameterDirection.Output; break;
                    case ParameterDirectionEnum.adParamInputOutput: op.Direction = System.Data.ParameterDirection.InputOutput; break;
                    case ParameterDirectionEnum.adParamReturnValue: op.Direction = System.Data.ParameterDirection.ReturnValue; break;
                }
                if (p.Size > 0) op.Size = p.Size;
                else if (op.Direction != System.Data.ParameterDirection.Input) op.Size = 4000;
                cmd.Parameters.Add(op);
            }
        }

        internal void ReadBack(OdbcCommand cmd)
        {
            for (int i = 0; i < Parameters.Count; i++)
                if (Parameters[i].Direction != ParameterDirectionEnum.adParamInput) Parameters[i].Value = cmd.Parameters[i].Value;
        }
    }

    public class Parameter
    {
        public string Name { get; set; } = "";
        public DataTypeEnum Type { get; set; }
        public ParameterDirectionEnum Direction { get; set; } = ParameterDirectionEnum.adParamInput;
        public int Size { get; set; }
        public object Value { get; set; } = DBNull.Value;
        public byte Precision { get; set; }
        public byte NumericScale { get; set; }
        public int Attributes { get; set; }
        public Properties Properties { get; } = new Properties();
    }

    public class Parameters : IEnumerable
    {
        private readonly List<Parameter> mItems = new List<Parameter>();
        public int Count => mItems.Count;
        public Parameter this[object Index] => Index is string n
            ? mItems.Find(p => string.Equals(p.Name, n, StringComparison.OrdinalIgnoreCase)) ?? throw Connection.Raise(new Error(3265, "Item cannot be found in the collection corresponding to the requested name or ordinal."))
            : mItems[Convert.ToInt32(Index)];
        public void Append(object Object) => mItems.Add((Parameter)Object);
        public void Delete(object Index) => mItems.Remove(this[Index]);
        public void Refresh() { }
        public IEnumerator GetEnumerator() => mItems.GetEnumerator();
    }
}
