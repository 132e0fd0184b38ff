/*
 * Contract for keyed settings storage. Settings implements it, and its Secure pair encrypts stored
 * values.
 */
namespace Lorvovia.BankingCloud.Interfaces
{
    public interface ISettings
    {
        T ReadValue<T>(string key, T defaultValue);
        T ReadSecureValue<T>(string key, T defaultValue);

        void WriteValue(string key, object value);
        void WriteSecureValue(string key, object value);
    }
}
