using System;

namespace Sage.WebAuthenticationBroker
{
    /// <summary>
    /// Options for <see cref="AuthenticationBroker"/> authentication methods.
    /// </summary>
    /// <remarks>
    ///     Use <see cref="SilentMode"/> to suppress the window prompt when
    ///     not required.
    ///     Use <see cref="UseTitle"/> to read the title of a page displayed
    ///     in the browser window for authentication.
    ///     Use both for custom authentication flows to detect user credential
    ///     collection flows within websites you might interact with.
    /// </remarks>
    [Flags]
    public enum WebAuthenticationOptions : uint
    {
        /// <summary>
        ///     No options set.
        /// </summary>
        None = 0,

        /// <summary>
        /// Do not prompt the user if not required.
        /// </summary>
        SilentMode = 1,

        /// <summary>
        /// Use the browser title instead of URL for OAuth checks.
        /// </summary>
        UseTitle = 2,
    }
}
