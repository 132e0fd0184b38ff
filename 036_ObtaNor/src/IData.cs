/*
 * COM interface with one SpecialName accessor that takes an int index and a bool flag and returns
 * a VARIANT as object. DataClass implements it.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("6AA21A5D-0DDD-4395-B110-73CE00F801FB")
     , TypeLibType((short)0x1040)

    ]
    public interface IData
    {

        #region Methods

        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(3)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        object get_VisibleRecordValues([In] int Index, [In] bool Formatted);

        #endregion
    }
}
