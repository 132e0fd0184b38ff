// Stands in for the ADO Recordset library (ADOR). Its recordset is ADODB's recordset, so its types
// are kept with ADODB's (see ADOR.cs in the ADODB stand-in) and this assembly forwards them there.
using System.Runtime.CompilerServices;

[assembly: TypeForwardedTo(typeof(ADOR.Recordset))]
[assembly: TypeForwardedTo(typeof(ADOR._Recordset))]
[assembly: TypeForwardedTo(typeof(ADOR.Field))]
[assembly: TypeForwardedTo(typeof(ADOR.ObjectStateEnum))]
[assembly: TypeForwardedTo(typeof(ADOR.CursorTypeEnum))]
[assembly: TypeForwardedTo(typeof(ADOR.LockTypeEnum))]
[assembly: TypeForwardedTo(typeof(ADOR.AffectEnum))]
[assembly: TypeForwardedTo(typeof(ADOR.FilterGroupEnum))]
[assembly: TypeForwardedTo(typeof(ADOR.FieldAttributeEnum))]
[assembly: TypeForwardedTo(typeof(ADOR.DataTypeEnum))]
