using Sage.Erp100.Launcher.Command;

namespace Sage.Erp100.Launcher
{
    /// <summary>
    /// Requests the launcher posts to its own window, and the answer it gives the interpreter for
    /// a task it started.
    /// </summary>
    public enum ProvideXRequest
    {
        Working = 1,
        ExecuteExceptionQueue = CommandMessageParams.StartView,
        Idle = CommandMessageParams.LaunchSaved,
        SetNonSubscriptionSkin = CommandMessageParams.ResetTheme
    }
}
