/*
 * One launchable module with its licensing state: licensed, demo period, licence count and a
 * limited-functionality level held as a long.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IModule
    {
        string Name { get; }
        bool Licensable { get; }
        bool IsLicensed { get; }
        bool InDemoPeriod { get; }
        long LicenseCount { get; }
        long LimitedFunctionailityMode { get; }
        void Launch();
    }
}
