// Stands in for the bank-feed service's client library: the logger and key-storage contracts.
namespace Sage.BankingCloud.Client.Interfaces
{
    public interface ILogger
    {
        void Error(string message);
    }

    /// <summary>Where the client reads and writes the access token.</summary>
    public interface IKeyStorage
    {
        string ReadKey();
        void WriteKey(string key);
    }

    /// <summary>Key storage holding one key per context.</summary>
    public interface IKeyStorageWithContext
    {
        string ReadKey(object context);
        void WriteKey(object context, string key);
    }
}
