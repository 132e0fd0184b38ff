/*
 * Ribbon commands reach the host as events. Each handler takes no arguments except
 * QuickGenerateLayout and QuickEditLayout, which receive a layout name. GetLayouts is an event
 * whose handler returns the list of layout names. LayoutsChanged works the other way, pushing a
 * new list of names into the ribbon.
 */
using System.Collections.Generic;

namespace Evdavia.NET.Integration.Interfaces
{
    public delegate void NewLayoutEventHandler();
    public delegate void ManageLayoutsEventHandler();
    public delegate void QuickGenerateLayoutEventHandler(string LayoutName);
    public delegate void QuickEditLayoutEventHandler(string LayoutName);
    public delegate void ShowTaskPaneEventHandler();
    public delegate void SendNowEventHandler();
    public delegate void SelectInstructionsEventHandler();
    public delegate void ManageInstructionsEventHandler();
    public delegate void DistributionSettingsEventHandler();

    /// <summary>
    /// Because this delegate returns a value, a multicast invocation yields only the last
    /// subscriber's list; with no subscriber the event field is null and must be checked before
    /// raising.
    /// </summary>
    public delegate List<string> GetLayoutsEventHandler();

    //-------------------------------------------------------
    public interface IExcelRibbonUI
    //-------------------------------------------------------
    {
        event NewLayoutEventHandler NewLayout;
        event ManageLayoutsEventHandler ManageLayouts;
        event QuickGenerateLayoutEventHandler QuickGenerateLayout;
        event QuickEditLayoutEventHandler QuickEditLayout;
        event ShowTaskPaneEventHandler ShowTaskPane;
        event GetLayoutsEventHandler GetLayouts;

        event SendNowEventHandler SendNow;
        event SelectInstructionsEventHandler SelectInstructions;
        event ManageInstructionsEventHandler ManageInstructions;

        event DistributionSettingsEventHandler DistributionSettings;

        void LayoutsChanged(List<string> Layouts);

        /// <summary>
        /// Two read-only flags that say whether the BI tools and distribution commands are offered.
        /// </summary>
        bool ShowBITools { get; }
        bool ShowDistribution { get; }
    }
}
