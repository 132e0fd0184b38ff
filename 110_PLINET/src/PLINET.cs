/*
 * Declares one delegate for each method of the __PLCOMMS interface, with matching names,
 * parameters and marshaling, so .NET code can attach handlers for those calls. ComVisible(false)
 * keeps these delegates out of what COM sees.
 */
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace PLINET
{
    [ComVisible(false)]
    public delegate void __PLCOMMS_CancelledEventHandler();

    [ComVisible(false)]
    public delegate void __PLCOMMS_CommandInfoEventHandler([In][MarshalAs(UnmanagedType.BStr)] string Command);

    [ComVisible(false)]
    public delegate void __PLCOMMS_CompleteEventHandler([In] bool Success);

    /// <summary>
    /// Number arrives as a BSTR string, not as an integer.
    /// </summary>
    [ComVisible(false)]
    public delegate void __PLCOMMS_ErrorEventHandler([In][MarshalAs(UnmanagedType.BStr)] string Description, [In][MarshalAs(UnmanagedType.BStr)] string Number);

    [ComVisible(false)]
    public delegate void __PLCOMMS_ProgressEventHandler([In] double PercentComplete);

    [ComVisible(false)]
    public delegate void __PLCOMMS_StartedEventHandler();

    [ComVisible(false)]
    public delegate void __PLCOMMS_StatusEventHandler([In][MarshalAs(UnmanagedType.BStr)] string Description, [In] short StateID);
}
