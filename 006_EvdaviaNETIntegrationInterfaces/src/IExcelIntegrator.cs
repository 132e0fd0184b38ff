/*
 * Groups the three Excel contracts for events, ribbon and workbook with the integration id,
 * language code and help file address.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IExcelIntegrator
    {
        IExcelEvents ExcelEvents { get; }
        IExcelRibbonUI RibbonUI { get; }
        IExcelWorkbookEvents WorkbookEvents { get; }
        string IntegrationGUID { get; }
        string LanguageCode { get; }
        string HelpFileURL { get; }
    }
}
