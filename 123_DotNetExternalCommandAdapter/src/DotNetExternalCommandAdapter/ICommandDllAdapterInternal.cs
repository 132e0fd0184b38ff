using System;
using System.Runtime.InteropServices;
namespace DotNetExternalCommandAdapter
{
    /// <summary>
    /// dnEC's DLL internal interface to communicate command loaders,
    /// which will reference v2 DLL any-configurations.
    /// this guid is different from dnEC's DLL interface.
    /// </summary>
    [Guid("867D230F-ABD3-44d5-B808-135359E72909")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface ICommandDllInternal
    {
        /// <summary>
        /// Host-facing mirror of ICommandDll, with getVersion added and commands exposed as
        /// ICommandInternal.
        /// </summary>
        int initialize(UInt16 version);
        void terminate();
        UInt16 getVersion();
        String getLastErrorString();
        /// <summary>
        /// Null when the library returns no command list.
        /// </summary>
        ICommandInternal[] getAllCommands();
        int canDoCommand(int CmdID, object[] arguments);
        int doCommand(int CmdID, object[] arguments);
        String getDisplayName();
    }
    /// <summary>
    /// dnEC's DLL internal interface to communicate command loaders,
    /// which will reference dnEC command loader DLL.
    /// this guid is different from dnEC's DLL interface.
    /// </summary>
    [Guid("2C24127B-E344-4e6a-BB14-44D974901815")]
    [InterfaceType(ComInterfaceType.InterfaceIsDual)]
    public interface ICommandDllManager
    {
        /// <summary>
        /// Entry point the host creates through the ProgId. Throws DotNetExternalCommandException
        /// when a file cannot be loaded.
        /// </summary>
        ICommandDllInternal[] loadAllAssemblies(String pattern, String searchdirs);
    }
} // DotNetExternalCommandAdapter namespace
