/*
 * Imported COM class with one indexed read, get_VisibleRecordValues. It passes an int index and a
 * bool flag to the COM object and returns the VARIANT it gets back as object.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("5E5D5532-ED10-4C2B-B7F4-C425EB43A346")
     , TypeLibType((System.Int16)2)
     , ClassInterface((System.Int16)0)

    ]
    public class DataClass
        : IData
            , Data
    {
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(3)]
        [SpecialName]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern object get_VisibleRecordValues([In] int Index, [In] bool Formatted);
    }
}
