namespace Sage.Erp100.Common.Interfaces
{
    /// <summary>
    /// The saved user interface settings the web tasks read.
    /// </summary>
    public interface IUIState
    {
        bool LegacyWeb { get; set; }

        bool EdgeDefaultContextMenus { get; set; }
    }
}
