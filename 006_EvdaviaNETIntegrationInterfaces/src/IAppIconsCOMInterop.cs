/*
 * Read-only set of module icons, one per module, each typed as object so the caller must cast it
 * to the implementer's image type.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IAppIconsCOMInterop
    {
        object AppIcon { get; }
        object ReportManagerIcon { get; }
        object AdminToolIcon { get; }
        object OLAPIcon { get; }
        object ViewerIcon { get; }
        object ETLManagerIcon { get; }
        object LicenseManagerIcon { get; }
        object SecurityManagerIcon { get; }
    }
}
