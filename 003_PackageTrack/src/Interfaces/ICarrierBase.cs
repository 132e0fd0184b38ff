/*
 * Read-only view of a carrier: its names, sample test numbers and tracking URL template.
 */
namespace PackageTrack.Interfaces
{
    public interface ICarrierBase
    {
        string Name { get; }
        string ParentName { get; }
        TestNumbersJsonClass TestNumbers { get; }
        string TrackingUrl { get; }
    }
}
