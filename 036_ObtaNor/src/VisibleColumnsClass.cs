/*
 * Imported COM class implementing IVisibleColumns. Its extern Find is forwarded by the runtime to
 * the COM object under DispId 3 and returns the Column it finds.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{

    [
     ComImport()
     , Guid("6509C6A5-7BEE-4471-8AEE-11F6D2416F2C")
     , TypeLibType((System.Int16)2)
     , ClassInterface((System.Int16)0)

    ]
    public class VisibleColumnsClass
        : IVisibleColumns
            , VisibleColumns
    {
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern Column Find([In] [MarshalAs(UnmanagedType.BStr)] string FieldName);
    }
}
