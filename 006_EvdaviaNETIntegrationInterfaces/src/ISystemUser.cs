namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Holds the name and password of the current system user.
    /// </summary>
    public interface ISystemUser
    {
        string User { get; set; }
        string Password { get; set; }
    }
}
