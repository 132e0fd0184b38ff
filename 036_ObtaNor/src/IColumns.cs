/*
 * COM interface declaring Find, which sends a field name as a BSTR and gets back a Column
 * interface. ColumnsClass implements it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("3C97E526-49E5-4D3A-8CA1-B3516A142E70")
     , TypeLibType((short)0x1040)

    ]
    public interface IColumns
    {

        #region Methods

        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        Column Find([In] [MarshalAs(UnmanagedType.BStr)] string FieldName);

        #endregion
    }
}
