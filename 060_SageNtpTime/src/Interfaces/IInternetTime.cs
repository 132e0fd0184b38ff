/*
 * Declares the dual COM interface, with fixed dispatch IDs, for reading network time as UTC, local
 * time or a formatted string, plus the PC-clock fallback and DNS-server flags.
 */
using System;
using System.Runtime.InteropServices;

namespace Sage.Ntp.Time.Interfaces
{
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    [Guid("92BD48B4-CBB1-4D1F-ABE7-E0EF4F52CD57")]
    public interface IInternetTime
    {
        [DispId(1)]
        DateTime GetDateTime(int timeout);

        [DispId(2)]
        DateTime GetLocalDateTime(int timeout);

        [DispId(3)]
        string GetDateString(string format, bool localTime, int timeout);

        [DispId(4)]
        bool UsePcTimeOnFailure { get; set; }

        [DispId(5)]
        bool UseDnsServers { get; set; }
    }
}
