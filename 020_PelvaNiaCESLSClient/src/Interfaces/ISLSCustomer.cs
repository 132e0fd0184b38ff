/*
 * Customer contract with one parameterless Load and one parameterless Update operation.
 */
namespace PelvaNia.CE.SLS.Client.Interfaces
{
    public interface ISLSCustomer
    {
        void Load();

        void Update();
    }
}
