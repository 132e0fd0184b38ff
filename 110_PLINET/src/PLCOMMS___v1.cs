/*
 * Declares a COM interface through which .NET code drives an object that is set up with properties
 * such as FTPScript, Timeout and proxy settings, run with Execute, and read back through
 * HTTPResponseBuffer. Cancel, Retry and ShutDown act on that same object. No member has a .NET
 * body: each call goes to the COM object by its DispId, so this side keeps no state of its own.
 * Execute, Cancel, Retry and ShutDown use the same DispIds as in _PLCOMMS, so both interfaces
 * reach the same entries in the object.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using InetCtlsObjects;

namespace PLINET
{
    /// <summary>
    /// The Guid names the COM interface, and ComImport tells the runtime to route calls to an
    /// existing COM object instead of looking for managed code.
    /// </summary>
    [Guid("6039D42A-0B28-422D-B727-A98BC92BA5BE")]
    [TypeLibType(16)]
    [ComImport]
    public interface PLCOMMS___v1
    {
        /// <summary>
        /// The getter and setter share one DispId because COM tells a read from a write by the
        /// invoke kind, not by the ID; every property below follows this pattern. DataTypeConstants
        /// comes from the InetCtlsObjects interop namespace.
        /// </summary>
        [DispId(1073938445)]
        DataTypeConstants FetchMode
        {
            // InternalCall with the Runtime code type means there is no managed body; the runtime
            // forwards the call to the COM object.
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938445)]
            get;
            // [param: In] marks the new value as flowing into the object only; nothing is copied
            // back.
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938445)]
            [param: In]
            set;
        }

        /// <summary>
        /// The string is marshaled as a BSTR, which is length-prefixed, in both the getter and the
        /// setter.
        /// </summary>
        [DispId(1745027076)]
        string FTPScript
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027076)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Plain 32-bit integer; the unit is decided by the COM object, not by this declaration.
        /// </summary>
        [DispId(1745027075)]
        int Timeout
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027075)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027075)]
            [param: In]
            set;
        }

        [DispId(1745027074)]
        int Delays
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027074)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027074)]
            [param: In]
            set;
        }

        /// <summary>
        /// With default COM marshaling, this bool crosses as a VARIANT_BOOL.
        /// </summary>
        [DispId(1745027073)]
        bool Interactive
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027073)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027073)]
            [param: In]
            set;
        }

        /// <summary>
        /// Both parameters are Optional with defaults, so a C# caller of this COM interface may
        /// write Execute(), which sends ExecAsync false and POST as an empty string. POST is ref
        /// and In/Out, so the object may replace the string, and the caller sees the new value
        /// after the call returns.
        /// </summary>
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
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

        /// <summary>
        /// Read-only: there is no setter.
        /// </summary>
        [DispId(1745027072)]
        object HTTPResponseBuffer
        {
            // MarshalAs Struct on an object return means the value arrives as a COM VARIANT, so
            // the .NET type of the result depends on what the object puts in it, and callers must
            // check it before casting.
            [DispId(1745027072)]
            [return: MarshalAs(UnmanagedType.Struct)]
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            get;
        }

        /// <summary>
        /// AccessConstants is an enum from the InetCtlsObjects interop namespace.
        /// </summary>
        [DispId(1073938460)]
        AccessConstants AccessType
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938460)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938460)]
            [param: In]
            set;
        }

        [DispId(1073938461)]
        bool AccessAuthenticate
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938461)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938461)]
            [param: In]
            set;
        }

        /// <summary>
        /// NamedProxy, ProxyUserName and ProxyPassword are each a BSTR string passed in and out
        /// with no conversion.
        /// </summary>
        [DispId(1073938462)]
        string NamedProxy
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938462)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938462)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1073938463)]
        string ProxyUserName
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938463)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938463)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1073938464)]
        string ProxyPassword
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938464)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938464)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Plain 32-bit integer stored and returned by the COM object.
        /// </summary>
        [DispId(1073938478)]
        int SolutionID
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938478)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1073938478)]
            [param: In]
            set;
        }
    }
}
