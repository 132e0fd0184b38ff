/*
 * Installation contract: Register, Unregister, and Load by serial number and version ID.
 */
namespace PelvaNia.CE.SLS.Client.Interfaces
{
    public interface ISLSSoftwareInstallation
    {
        void Register();

        void Unregister();

        void Load(string serialNumber, string versionId);
    }
}
