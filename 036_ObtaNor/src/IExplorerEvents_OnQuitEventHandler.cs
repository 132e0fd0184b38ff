/*
 * Parameterless callback type for the quit notification, hidden from COM.
 */
namespace ObtaNor
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public delegate void IExplorerEvents_OnQuitEventHandler();

}
