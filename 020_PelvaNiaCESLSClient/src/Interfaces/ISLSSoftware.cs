/*
 * Software contract with parameterless Load and Register operations.
 */
namespace PelvaNia.CE.SLS.Client.Interfaces
{
    public interface ISLSSoftware
    {
        void Load();

        void Register();
    }
}
