/*
 * Declares a dispatch interface of seven methods, Started, CommandInfo, Status, Progress,
 * Complete, Cancelled and Error, with DispIds 1 to 7, matching the delegates in PLINET.cs.
 * InterfaceType(2) makes it dispatch-only, so each call arrives through IDispatch::Invoke by its
 * DispId rather than through a vtable slot.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PLINET
{
    [Guid("C54F2543-6C28-4AA6-9DCA-E6F14C2F6C8A")]
    [InterfaceType(2)]
    [TypeLibType(4240)]
    [ComImport]
    public interface __PLCOMMS
    {
        /// <summary>
        /// PreserveSig on each method keeps the signature as declared, so the runtime does not turn
        /// a failure HRESULT into an exception.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Started();

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void CommandInfo([In][MarshalAs(UnmanagedType.BStr)] string Command);

        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Status([In][MarshalAs(UnmanagedType.BStr)] string Description, [In] short StateID);

        /// <summary>
        /// PercentComplete is a double; its range is set by the caller of this method.
        /// </summary>
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Progress([In] double PercentComplete);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Complete([In] bool Success);

        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Cancelled();

        /// <summary>
        /// Number is a BSTR string, as in the matching delegate.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [PreserveSig]
        void Error([In][MarshalAs(UnmanagedType.BStr)] string Description, [In][MarshalAs(UnmanagedType.BStr)] string Number);
    }
}
