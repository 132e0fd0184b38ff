/*
 * Reports whether the loaded workbook is valid and raises TriggerDataLoad to ask for a data load.
 */
using Microsoft.Office.Interop.Excel;

namespace Evdavia.NET.Integration.Interfaces
{
    public delegate void TriggerDataLoadEventHandler();
    public interface IExcelWorkbookEvents
    {
        event TriggerDataLoadEventHandler TriggerDataLoad;

        void ValidWorkbookLoaded();
        void InvalidWorkbookLoaded();
    }
}
