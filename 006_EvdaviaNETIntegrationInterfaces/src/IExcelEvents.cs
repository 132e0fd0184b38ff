/*
 * Contract between an Excel add-in and its host. Before and After hooks around saving a document,
 * getting a document and getting data return an ExcelContinuationAction. The methods do that work
 * through ref and out parameters and return a Boolean success flag. Four events report when a
 * save, document fetch, data fetch or connect has completed.
 */
using System;
using Microsoft.Office.Interop.Excel;

namespace Evdavia.NET.Integration.Interfaces
{
    /// <summary>
    /// Same meaning as ContinuationAction, declared separately for the Excel contract; NONE is
    /// the answer of a hook that takes no part.
    /// </summary>
    public enum ExcelContinuationAction { eContinue, eAbort, NONE }
    /// <summary>
    /// Error counterpart of ExcelContinuationAction; unlike ErrorHandlerContinuation it has no
    /// SystemDefault alias.
    /// </summary>
    public enum ExcelErrorHandlerContinuation { eNotHandled, eHandled }

    public delegate void SaveDocumentCompleteEventHandler();
    public delegate void GetDocumentCompleteEventHandler(string DocumentPath);
    /// <summary>
    /// The completion handlers deliver the result they report: a path for a document, an
    /// IExcelSheet for data and the authorisation flag for a connect.
    /// </summary>
    public delegate void GetDataCompleteEventHandler(IExcelSheet SheetData);
    public delegate void ConnectCompleteEventHandler(bool Authorized);

    //-------------------------------------------------------
    public interface IExcelEvents
    //-------------------------------------------------------
    {
        // Save and Get Document Complete
        event SaveDocumentCompleteEventHandler SaveDocumentComplete;
        event GetDocumentCompleteEventHandler GetDocumentComplete;

        event GetDataCompleteEventHandler GetDataComplete;
        event ConnectCompleteEventHandler ConnectComplete;

        // Properties
        bool EventsDisabled { get; }
        bool ErrorEventsDisabled { get; }
        bool AutomaticallyPopulateExcel { get; }

        // Events
        ExcelContinuationAction BeforeSaveDocument();
        ExcelContinuationAction AfterSaveDocument();

        ExcelContinuationAction BeforeGetDocument();
        ExcelContinuationAction AfterGetDocument();

        ExcelContinuationAction BeforeGetData();
        ExcelContinuationAction AfterGetData();

        // Methods
        Boolean SaveDocument(ref Workbook workbook);
        /// <summary>
        /// GetDocument and the first GetData return their results through out parameters, so an
        /// implementation must assign them even when it returns false.
        /// </summary>
        Boolean GetDocument(out string DocumentPath);
        Boolean GetData(out IExcelSheet sheetData);
        /// <summary>
        /// This overload works on a workbook passed by ref instead of handing back an IExcelSheet.
        /// </summary>
        Boolean GetData(ref Workbook workbook);
        Boolean Connect();
    }
}
