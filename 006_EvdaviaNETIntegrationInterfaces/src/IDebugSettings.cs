/*
 * Holds a single settable flag that switches the shell into its debug mode.
 */
namespace Evdavia.NET.Integration.Interfaces
{
    public interface IDebugSettings 
    {
        bool ShellDebugMode { get; set; }
    }
}
