/*
 * Names each bracketed webconfig section marker as a state, plus None.
 */
namespace Sage.Erp100.Launcher.State
{
  internal enum WebConfigParseState
  {
    /// <summary>
    /// None is zero, the default value of this enum.
    /// </summary>
    None,
    LaunchExternal,
    Integration,
    RequiredIeVersion,
    BlockNewWindow,
    DisableHostedNewWindow,
    DisablePersistence,
    UserBasedPersistence,
    LegacyWebView,
    RemapRedirect,
  };

}
