/*
 * Defines the request object returned by Protocol.GetRequest and the numeric codes written into
 * each frame's type slot.
 */
namespace FenlaVan
{
    public class Request
    {
        /// <summary>
        /// Argument choices for X3AddInIPCClient.OnTableGrow and OnTableShrink. These values, 1 to
        /// 3, are never sent themselves; they are mapped to RequestTypes codes first.
        /// </summary>
        public enum OnTableGrow
        {
            ShiftCellsDown = 1,
            InsertRows,
            DoNothing
        }

        public enum OnTableShrink
        {
            DeleteCells = 1,
            DeleteRows,
            DoNothing
        }

        public enum RequestTypes
        {
            /// <summary>
            /// Codes count up from 1 in declaration order, so Connect is 1 and IsX3Connected is 26.
            /// Inserting a member shifts every later code.
            /// </summary>
            Connect = 1,
            ServerSettings,
            Settings,
            RefreshAll,
            SaveToX3,
            ShowActionPanel,
            HideActionPanel,
            OnTableGrow_ShiftCellsDown,
            OnTableGrow_InsertRows,
            OnTableGrow_DoNothing,
            OnTableShrink_DeleteCells,
            OnTableShrink_DeleteRows,
            OnTableShrink_DoNothing,
            BrowseForTemplates,
            BrowseForReports,
            SageIntelligenceSettings,
            DataDumpOnExcelComplete,
            QueryActionPanelVisibility,
            ActionPanelVisible,
            ActionPanelHidden,
            Connected,
            X3RibbonLoaded,
            DisableSaveToX3Button,
            EnableSaveToX3Button,
            IsX3RibbonLoaded,
            IsX3Connected,
            // What the report designer's pipe server reads from RDAddInIPCClient's frames
            StartWizardDataLoad = DataDumpOnExcelComplete,
            SyracuseB2BModeRequest = Connected,
            ConnectToX3 = X3RibbonLoaded,
            ExcelFunctionsOK = EnableSaveToX3Button,
            ExcelFunctionsNotInTemplate = DisableSaveToX3Button,
            /// <summary>
            /// Set explicitly to 27, so the numbering continues after IsX3Connected instead of
            /// after the last alias. EditorGetSelectedItems follows as 28.
            /// </summary>
            EditorGetAllCategories = IsX3Connected + 1,
            EditorGetSelectedItems
        }

        public Request(RequestTypes requestType, string data)
        {
            Data = data;
            RequestType = requestType;
        }

        public string Data { get; private set; }
        public RequestTypes RequestType { get; private set; }
    }
}
