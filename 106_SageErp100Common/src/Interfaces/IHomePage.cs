namespace Sage.Erp100.Common.Interfaces
{
    /// <summary>
    /// The home page with its local copy and its online address.
    /// </summary>
    public interface IHomePage
    {
        bool IsHomePage(string address);

        void WaitFor();

        bool IsOnline { get; }

        string LocalUrl { get; }

        string RemoteUrl { get; }
    }
}
