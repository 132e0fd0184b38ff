/*
 * Declares members exposed to COM through IDispatch: read-only strings, page checks, task and
 * program launches, and object creation.
 */
namespace Sage.Erp100.Launcher
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// Together with the IDispatch-only interface type, this lets callers bind to members late, by
    /// name.
    /// </summary>
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IWebExternal
    {
        string Company
        {
            get;
        }

        string CustomerNo
        {
            get;
        }

        bool CheckExists(string pageUri);

        void LaunchTask(int taskId);

        void LaunchProgram(string programName);

        void ParsePayload(string payload);

        void SetTitle(string titleText);

        object ProvideX
        {
            get;
        }

        object CreateProvideX();

        object CreateObject(string programmaticId);

        void ReleaseAll();

        string Version
        {
            get;
        }
    }
}
