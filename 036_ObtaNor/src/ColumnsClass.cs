/*
 * Imported COM class with one member, Find, which sends a field name to the COM object as a BSTR
 * and returns its Column interface. The runtime supplies the body.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("7463A9BE-A299-402C-89D3-172388988890")
     , ClassInterface((System.Int16)0)

    ]
    public class ColumnsClass
        : IColumns
            , Columns
    {
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern Column Find([In] [MarshalAs(UnmanagedType.BStr)] string FieldName);
    }
}
