namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Holds the name of the current system user.
    /// </summary>
    public interface ISystemUser
    {
        string User { get; set; }
    }
}
