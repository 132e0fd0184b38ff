using System.Collections.Generic;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>One choice of the global download action: its text and the action's number.</summary>
    public class Config_Download_Action
    {
        public Config_Download_Action(SAU_Download.dnActions action, string resourceKey)
        {
            DownloadActions = (int)action;
            ActionName = Localization.GetString(resourceKey);
        }

        public string ActionName { get; set; }
        public int DownloadActions { get; set; }
    }

    /// <summary>The global download actions offered, in the order of their numbers.</summary>
    public class Config_Download_GlobalActionList : List<Config_Download_Action>
    {
        public Config_Download_GlobalActionList()
        {
            Add(new Config_Download_Action(SAU_Download.dnActions.GlobalOverride, "dnActionGlobalOverride"));
            Add(new Config_Download_Action(SAU_Download.dnActions.Default, "dnActionDownloadInstall"));
            Add(new Config_Download_Action(SAU_Download.dnActions.DownloadOnly, "dnActionDownloadOnly"));
            Add(new Config_Download_Action(SAU_Download.dnActions.NotifyOnly, "dnActionNotifyOnly"));
        }
    }
}
