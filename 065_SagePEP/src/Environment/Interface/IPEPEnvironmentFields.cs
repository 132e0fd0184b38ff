namespace Sage.PEP.Environment.Interface
{
    /// <summary>
    /// What the PEP client asks of the environment collector it loads at run time.
    /// </summary>
    public interface IPEPEnvironmentFields
    {
        /// <summary>
        /// Collects the machine facts for the application, waiting at most timeout milliseconds,
        /// and returns them as XML.
        /// </summary>
        string GetEnvironmentFields(string appID, int timeout);
    }
}
