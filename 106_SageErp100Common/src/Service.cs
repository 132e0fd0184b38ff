/*
 * Declares the subscription modes, of which AppConstants.UiMode uses None, and a set of load flags
 * whose Server, User, Terminal and Support names reuse the four base bits.
 */
using System;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// The service mode that defines main application behavior.
    /// </summary>
    public enum SubscriptionMode
    {
        None,
        BasicSubscription,
        StandardSubscription
    }

    [Flags]
    public enum LoadFlags
    {
        UserId = 0x01,
        TechId = 0x02,
        ServerPath = 0x04,
        StateLoaded = 0x08,
        Server = ServerPath,
        User = UserId,
        Terminal = TechId,
        Support = StateLoaded,
        /// <summary>
        /// All sets the four distinct bits, so it equals 0x0F.
        /// </summary>
        All = UserId | TechId | ServerPath | StateLoaded
    }
    
}
