/*
 * COM interface declaring Find, which sends a field name as a BSTR and returns a Column interface.
 * VisibleColumnsClass implements it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("4E2F8386-3E1A-4DC5-AC01-859246FEAF25")
     , TypeLibType((short)0x1040)

    ]
    public interface IVisibleColumns
    {

        #region Methods

        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        Column Find([In] [MarshalAs(UnmanagedType.BStr)] string FieldName);

        #endregion
    }
}
