/*
 * Exposes one memory-usage percentage, hiding how it is measured.
 */
namespace ValmeVex.Diagnostics
{
    public interface IMemoryInfo
    {
        long GetPercentageOfMaxRamUsed();
    }
}
