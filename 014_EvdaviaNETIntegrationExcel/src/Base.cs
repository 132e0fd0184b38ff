/*
 * Supplies abstract base classes for an Excel integration. Base implements IExcelIntegrator and
 * returns three helper objects through abstract properties: one for Excel events, one for the
 * ribbon UI and one for workbook events. Nested abstract classes give default implementations of
 * those three interfaces. Each nested class declares public virtual events and implements the
 * matching interface events explicitly, so a handler added through the interface reaches the
 * public event, with a lock on the current handler list once one exists. The virtual methods
 * return neutral values (false, NONE, null or empty output), so a subclass overrides only the
 * steps it supports.
 */
using Evdavia.NET.Integration.Interfaces;
using Microsoft.Office.Interop.Excel;
using System.Collections.Generic;

namespace Evdavia.NET.Integration.Excel
{
    /// <summary>
    /// Root of a concrete integrator; being serializable and a MarshalByRefObject, instances can be
    /// reached by reference across application-domain boundaries.
    /// </summary>
    [System.Serializable]
    public abstract class Base :
        System.MarshalByRefObject, IExcelIntegrator
    {
        /// <summary>
        /// A concrete integrator must return its IExcelEvents object here; the nested MyExcelEvents
        /// class gives a ready-made base for it.
        /// </summary>
        public abstract IExcelEvents ExcelEvents { get; }
       
        /// <summary>
        /// Returns an empty string unless a subclass overrides it.
        /// </summary>
        public virtual string IntegrationGUID { get => ""; }

        /// <summary>
        /// Reports en unless a subclass overrides it with another language code.
        /// </summary>
        public virtual string LanguageCode { get => "en"; }

        /// <summary>
        /// Must be supplied by the subclass; MyExcelRibbonUI below is a base for it.
        /// </summary>
        public abstract IExcelRibbonUI RibbonUI { get; }

        /// <summary>
        /// Default help address; override it to point at the integration's own help file.
        /// </summary>
        public virtual string HelpFileURL { get => "http://www.product-docs.example"; }

        /// <summary>
        /// Must be supplied by the subclass; MyExcelWorkbookEvents below is a base for it.
        /// </summary>
        public abstract IExcelWorkbookEvents WorkbookEvents { get; }

        /// <summary>
        /// Protected, so only subclasses can create an instance; it does no setup of its own.
        /// </summary>
        protected Base()
        {
        }

        /// <summary>
        /// Default IExcelEvents covering the connect, get-data, get-document and save-document
        /// steps, each of which reports that nothing was done until a subclass overrides it.
        /// </summary>
        [System.Serializable]
        public abstract class MyExcelEvents :
        System.MarshalByRefObject,
        IExcelEvents
        {
            #region IExcelEvents Members

            /// <summary>
            /// Off by default; a subclass returns true to turn on automatic population.
            /// </summary>
            public virtual bool AutomaticallyPopulateExcel => false;

            /// <summary>
            /// These public virtual events hold the handlers; the explicit interface events below
            /// forward each subscription to them.
            /// </summary>
            public virtual event SaveDocumentCompleteEventHandler SaveDocumentComplete;
            public virtual event GetDocumentCompleteEventHandler GetDocumentComplete;
            public virtual event GetDataCompleteEventHandler GetDataComplete;
            public virtual event ConnectCompleteEventHandler ConnectComplete;

            /// <summary>
            /// Subscriptions made through an IExcelEvents reference come here and are passed on to
            /// the public SaveDocumentComplete event.
            /// </summary>
            event SaveDocumentCompleteEventHandler IExcelEvents.SaveDocumentComplete
            {
                add
                {
                    // With no handler attached there is no delegate object to lock on, so the
                    // first handler is added without a lock.
                    if (SaveDocumentComplete == null)
                    {
                        SaveDocumentComplete += value;
                        return;
                    }
                    // Once at least one handler exists, the current delegate instance is the lock
                    // object around the combine.
                    lock (SaveDocumentComplete)
                    {
                        SaveDocumentComplete += value;
                    }
                }
                remove
                {
                    // Removing while no handler is attached returns at once, which also keeps null
                    // out of the lock statement, since locking on null throws.
                    if (SaveDocumentComplete == null)
                        return;
                    lock (SaveDocumentComplete)
                    {
                        SaveDocumentComplete -= value;
                    }
                }
            }

            /// <summary>
            /// Same pattern as SaveDocumentComplete: forwards to the public GetDocumentComplete
            /// event, adding the first handler without a lock.
            /// </summary>
            event GetDocumentCompleteEventHandler IExcelEvents.GetDocumentComplete
            {
                add
                {
                    if (GetDocumentComplete == null)
                    {
                        GetDocumentComplete += value;
                        return;
                    }
                    lock (GetDocumentComplete)
                    {
                        GetDocumentComplete += value;
                    }
                }
                // Does nothing when no handler is attached; otherwise removes under a lock on the
                // current delegate.
                remove
                {
                    if (GetDocumentComplete == null)
                        return;
                    lock (GetDocumentComplete)
                    {
                        GetDocumentComplete -= value;
                    }
                }
            }

            /// <summary>
            /// Same add and remove pattern, forwarding to the public GetDataComplete event.
            /// </summary>
            event GetDataCompleteEventHandler IExcelEvents.GetDataComplete
            {
                add
                {
                    if (GetDataComplete == null)
                    {
                        GetDataComplete += value;
                        return;
                    }
                    lock (GetDataComplete)
                    {
                        GetDataComplete += value;
                    }
                }
                remove
                {
                    if (GetDataComplete == null)
                        return;
                    lock (GetDataComplete)
                    {
                        GetDataComplete -= value;
                    }
                }
            }

            /// <summary>
            /// Same add and remove pattern, forwarding to the public ConnectComplete event.
            /// </summary>
            event ConnectCompleteEventHandler IExcelEvents.ConnectComplete
            {
                add
                {
                    if (ConnectComplete == null)
                    {
                        ConnectComplete += value;
                        return;
                    }
                    lock (ConnectComplete)
                    {
                        ConnectComplete += value;
                    }
                }
                remove
                {
                    if (ConnectComplete == null)
                        return;
                    lock (ConnectComplete)
                    {
                        ConnectComplete -= value;
                    }
                }
            }

            /// <summary>
            /// Hook for after the get-data step; returns NONE unless overridden.
            /// </summary>
            public virtual ExcelContinuationAction AfterGetData()
            {
                return ExcelContinuationAction.NONE;
            }

            /// <summary>
            /// Hook for before the get-data step; returns NONE unless overridden.
            /// </summary>
            public virtual ExcelContinuationAction BeforeGetData()
            {
                return ExcelContinuationAction.NONE;
            }

            /// <summary>
            /// True by default, so error events count as disabled until a subclass returns false.
            /// </summary>
            public virtual bool ErrorEventsDisabled => true;

            /// <summary>
            /// True by default, so events count as disabled until a subclass returns false.
            /// </summary>
            public virtual bool EventsDisabled => true;

            /// <summary>
            /// Leaves the workbook reference as passed and returns false; a subclass overrides this
            /// to fill the workbook.
            /// </summary>
            public virtual bool GetData(
                    ref Microsoft.Office.Interop.Excel.Workbook workbook
                )
            {
                return false;
            }

            /// <summary>
            /// The out parameter must be assigned, so it gets null, and false reports that no sheet
            /// data was produced.
            /// </summary>
            public virtual bool GetData(out IExcelSheet sheetData)
            {
                sheetData = null;
                return false;
            }

            /// <summary>
            /// Returns false, meaning no connection is made, until a subclass overrides it.
            /// </summary>
            public virtual bool Connect()
            {
                return false;
            }

            /// <summary>
            /// Sets the out path to an empty string and returns false, so no document path is
            /// offered by default.
            /// </summary>
            public virtual bool GetDocument(out string DocumentPath)
            {
                DocumentPath = "";
                return false;
            }

            /// <summary>
            /// Hook for after the get-document step; returns NONE unless overridden.
            /// </summary>
            public virtual ExcelContinuationAction AfterGetDocument()
            {
                return ExcelContinuationAction.NONE;
            }

            /// <summary>
            /// Hook for before the get-document step; returns NONE unless overridden.
            /// </summary>
            public virtual ExcelContinuationAction BeforeGetDocument()
            {
                return ExcelContinuationAction.NONE;
            }

            /// <summary>
            /// Returns false without touching the workbook; a subclass overrides this to perform
            /// the save.
            /// </summary>
            public virtual bool SaveDocument(ref Microsoft.Office.Interop.Excel.Workbook workbook)
            {
                return false;
            }

            /// <summary>
            /// Hook for after the save step; returns NONE unless overridden.
            /// </summary>
            public virtual ExcelContinuationAction AfterSaveDocument()
            {
                return ExcelContinuationAction.NONE;
            }

            /// <summary>
            /// Hook for before the save step; returns NONE unless overridden.
            /// </summary>
            public virtual ExcelContinuationAction BeforeSaveDocument()
            {
                return ExcelContinuationAction.NONE;
            }

            #endregion

            /// <summary>
            /// Protected so only subclasses construct it; no state is set up here.
            /// </summary>
            protected MyExcelEvents()
            {
            }
        }


        /// <summary>
        /// Default IExcelRibbonUI with ten ribbon events, a no-op layout notification and both
        /// optional ribbon areas shown.
        /// </summary>
        [System.Serializable]
        public abstract class MyExcelRibbonUI : System.MarshalByRefObject, IExcelRibbonUI
        {
            #region IExcelRibbonUI Members

            /// <summary>
            /// Ten public virtual ribbon events; each has an explicit interface event below that
            /// forwards to it.
            /// </summary>
            public virtual event NewLayoutEventHandler NewLayout;
            public virtual event ManageLayoutsEventHandler ManageLayouts;
            public virtual event QuickGenerateLayoutEventHandler QuickGenerateLayout;
            public virtual event QuickEditLayoutEventHandler QuickEditLayout;
            public virtual event ShowTaskPaneEventHandler ShowTaskPane;
            public virtual event GetLayoutsEventHandler GetLayouts;
            public virtual event SendNowEventHandler SendNow;
            public virtual event SelectInstructionsEventHandler SelectInstructions;
            public virtual event ManageInstructionsEventHandler ManageInstructions;
            public virtual event DistributionSettingsEventHandler DistributionSettings;

            /// <summary>
            /// A subscription through IExcelRibbonUI is passed on to the public NewLayout event:
            /// the first handler is added without a lock, later ones under a lock on the current
            /// delegate.
            /// </summary>
            event NewLayoutEventHandler IExcelRibbonUI.NewLayout
            {
                add
                {
                    if (NewLayout == null)
                    {
                        NewLayout += value;
                        return;
                    }
                    lock (NewLayout)
                    {
                        NewLayout += value;
                    }
                }
                // Removal returns early with no handlers, so the lock never receives null.
                remove
                {
                    if (NewLayout == null)
                        return;
                    lock (NewLayout)
                    {
                        NewLayout -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for ManageLayouts.
            /// </summary>
            event ManageLayoutsEventHandler IExcelRibbonUI.ManageLayouts
            {
                add
                {
                    if (ManageLayouts == null)
                    {
                        ManageLayouts += value;
                        return;
                    }
                    lock (ManageLayouts)
                    {
                        ManageLayouts += value;
                    }
                }
                remove
                {
                    if (ManageLayouts == null)
                        return;
                    lock (ManageLayouts)
                    {
                        ManageLayouts -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for QuickGenerateLayout.
            /// </summary>
            event QuickGenerateLayoutEventHandler IExcelRibbonUI.QuickGenerateLayout
            {
                add
                {
                    if (QuickGenerateLayout == null)
                    {
                        QuickGenerateLayout += value;
                        return;
                    }
                    lock (QuickGenerateLayout)
                    {
                        QuickGenerateLayout += value;
                    }
                }
                remove
                {
                    if (QuickGenerateLayout == null)
                        return;
                    lock (QuickGenerateLayout)
                    {
                        QuickGenerateLayout -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for QuickEditLayout.
            /// </summary>
            event QuickEditLayoutEventHandler IExcelRibbonUI.QuickEditLayout
            {
                add
                {
                    if (QuickEditLayout == null)
                    {
                        QuickEditLayout += value;
                        return;
                    }
                    lock (QuickEditLayout)
                    {
                        QuickEditLayout += value;
                    }
                }
                remove
                {
                    if (QuickEditLayout == null)
                        return;
                    lock (QuickEditLayout)
                    {
                        QuickEditLayout -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for ShowTaskPane.
            /// </summary>
            event ShowTaskPaneEventHandler IExcelRibbonUI.ShowTaskPane
            {
                add
                {
                    if (ShowTaskPane == null)
                    {
                        ShowTaskPane += value;
                        return;
                    }
                    lock (ShowTaskPane)
                    {
                        ShowTaskPane += value;
                    }
                }
                remove
                {
                    if (ShowTaskPane == null)
                        return;
                    lock (ShowTaskPane)
                    {
                        ShowTaskPane -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for GetLayouts.
            /// </summary>
            event GetLayoutsEventHandler IExcelRibbonUI.GetLayouts
            {
                add
                {
                    if (GetLayouts == null)
                    {
                        GetLayouts += value;
                        return;
                    }
                    lock (GetLayouts)
                    {
                        GetLayouts += value;
                    }
                }
                remove
                {
                    if (GetLayouts == null)
                        return;
                    lock (GetLayouts)
                    {
                        GetLayouts -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for SendNow.
            /// </summary>
            event SendNowEventHandler IExcelRibbonUI.SendNow
            {
                add
                {
                    if (SendNow == null)
                    {
                        SendNow += value;
                        return;
                    }
                    lock (SendNow)
                    {
                        SendNow += value;
                    }
                }
                remove
                {
                    if (SendNow == null)
                        return;
                    lock (SendNow)
                    {
                        SendNow -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for SelectInstructions.
            /// </summary>
            event SelectInstructionsEventHandler IExcelRibbonUI.SelectInstructions
            {
                add
                {
                    if (SelectInstructions == null)
                    {
                        SelectInstructions += value;
                        return;
                    }
                    lock (SelectInstructions)
                    {
                        SelectInstructions += value;
                    }
                }
                remove
                {
                    if (SelectInstructions == null)
                        return;
                    lock (SelectInstructions)
                    {
                        SelectInstructions -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for ManageInstructions.
            /// </summary>
            event ManageInstructionsEventHandler IExcelRibbonUI.ManageInstructions
            {
                add
                {
                    if (ManageInstructions == null)
                    {
                        ManageInstructions += value;
                        return;
                    }
                    lock (ManageInstructions)
                    {
                        ManageInstructions += value;
                    }
                }
                remove
                {
                    if (ManageInstructions == null)
                        return;
                    lock (ManageInstructions)
                    {
                        ManageInstructions -= value;
                    }
                }
            }

            /// <summary>
            /// Same forwarding pattern, for DistributionSettings.
            /// </summary>
            event DistributionSettingsEventHandler IExcelRibbonUI.DistributionSettings
            {
                add
                {
                    if (DistributionSettings == null)
                    {
                        DistributionSettings += value;
                        return;
                    }
                    lock (DistributionSettings)
                    {
                        DistributionSettings += value;
                    }
                }
                remove
                {
                    if (DistributionSettings == null)
                        return;
                    lock (DistributionSettings)
                    {
                        DistributionSettings -= value;
                    }
                }
            }


            /// <summary>
            /// Receives the current list of layout names; ignored by default, so a subclass
            /// overrides it to react.
            /// </summary>
            public virtual void LayoutsChanged(List<string> Layouts)
            {
            }

            /// <summary>
            /// True by default; override it to return false to hide this ribbon area.
            /// </summary>
            public virtual bool ShowBITools => true;

            /// <summary>
            /// True by default; override it to return false to hide the distribution area.
            /// </summary>
            public virtual bool ShowDistribution => true;

            #endregion

            /// <summary>
            /// Protected constructor with no setup, used only by subclasses.
            /// </summary>
            protected MyExcelRibbonUI()
            {
            }
        }


        /// <summary>
        /// Default IExcelWorkbookEvents with a single data-load event and two empty notifications
        /// for the result of loading a workbook.
        /// </summary>
        [System.Serializable]
        public abstract class MyExcelWorkbookEvents : System.MarshalByRefObject, IExcelWorkbookEvents
        {
            #region IExcelWorkbookEvents Members

            /// <summary>
            /// Handlers attached through the interface end up on this public virtual event.
            /// </summary>
            public virtual event TriggerDataLoadEventHandler TriggerDataLoad;

            /// <summary>
            /// Same forwarding pattern as the other classes: the first handler is added without a
            /// lock, later adds and removes lock on the current delegate, and removal with no
            /// handlers returns early.
            /// </summary>
            event TriggerDataLoadEventHandler IExcelWorkbookEvents.TriggerDataLoad
            {
                add
                {
                    if (TriggerDataLoad == null)
                    {
                        TriggerDataLoad += value;
                        return;
                    }
                    lock (TriggerDataLoad)
                    {
                        TriggerDataLoad += value;
                    }
                }
                remove
                {
                    if (TriggerDataLoad == null)
                        return;
                    lock (TriggerDataLoad)
                    {
                        TriggerDataLoad -= value;
                    }
                }
            }

            /// <summary>
            /// Called for a workbook that loaded as valid; empty by default.
            /// </summary>
            public virtual void ValidWorkbookLoaded()
            {
            }

            /// <summary>
            /// Called for a workbook that loaded as invalid; empty by default.
            /// </summary>
            public virtual void InvalidWorkbookLoaded()
            {
            }


            #endregion

            /// <summary>
            /// Protected constructor with no setup, used only by subclasses.
            /// </summary>
            protected MyExcelWorkbookEvents()
            {
            }
        }
    }
}
