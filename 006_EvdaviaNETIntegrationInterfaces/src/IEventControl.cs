namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Raises the lifecycle hooks that IEvdaviaEvents receives.
    /// </summary>
    public interface IEventControl
    {
        void RaiseBeforeInitialise();
        void RaiseAfterInitialise();
        void RaiseBeforeStartup(eCoreRunMode Mode);
        void RaiseAfterStartup(eCoreRunMode Mode);
        void RaiseBeforeShutDown(eCoreRunMode Mode);
        void RaiseAfterShutDown(eCoreRunMode Mode);
    }
}
