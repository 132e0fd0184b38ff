/*
 * Describes one COM-visible update as three read-write strings: its version, its script and its
 * relevant OEM key.
 */
using System.Runtime.InteropServices;

namespace Evdavia.NET.Interfaces.Metabase
{
    [ComVisible(true)]
    public interface IMetabaseUpdate 
    { 
        string Version { get; set; } 
        string UpdateScript { get; set; } 
        string RelevantOEMKey { get; set; } 
    }
}
