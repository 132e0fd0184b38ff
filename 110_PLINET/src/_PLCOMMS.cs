/*
 * Declares the object's COM interface that holds only its four action methods. The DispIds match
 * those in PLCOMMS___v1, so a call through either interface reaches the same entry in the object.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PLINET
{
    [Guid("168EF9BB-9F86-4289-BC10-FE23FE0A76E8")]
    [TypeLibType(4304)]
    [ComImport]
    public interface _PLCOMMS
    {
        /// <summary>
        /// Called from C# with no arguments, ExecAsync is false and POST is an empty string, which
        /// the object may overwrite.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809349)]
        void Execute([In][Optional][DefaultParameterValue(false)] bool ExecAsync, [In][Out][Optional][DefaultParameterValue("")][MarshalAs(UnmanagedType.BStr)] ref string POST);

        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Cancel();

        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void Retry();

        [DispId(1610809358)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ShutDown();
    }
}
