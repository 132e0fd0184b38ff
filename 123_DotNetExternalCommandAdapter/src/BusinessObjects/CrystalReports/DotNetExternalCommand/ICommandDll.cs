/*
 * Defines what a command assembly implements for the host, plus integer codes for menu placement
 * and command results. The adapter creates each public concrete class implementing ICommandDll and
 * forwards calls to it unchanged, so the ints it returns reach the host as-is, and CRCError lists
 * those codes.
 */
using System;
using System.Runtime.InteropServices;
using BusinessObjects.CrystalReports.DotNetExternalCommand;
namespace BusinessObjects.CrystalReports.DotNetExternalCommand
{
    public class CRMenuType
    {
        public const int CRCFileMenu = 0;
        public const int CRCAddInsMenu = 8;
        public const int CRCFileNewMenu = 9; // the new menu in menu bar tool
    }
    /// <summary>
    /// .NET internal interface between a host app and a command DLL.
    /// </summary>
    [ComVisible(false)]
    public interface ICommandDll
    {
        int initialize(UInt16 version);
        void terminate();
        String getLastErrorString();
        ICommand[] getAllCommands();
        int canDoCommand(int CmdID, object[] arguments);
        int doCommand(int CmdID, object[] arguments);
        String getDisplayName();
    } // ICommandDLL
    /// <summary>
    /// Result codes: CRCNoError is zero and CRCDLLError is the only negative value.
    /// </summary>
    public class CRCError
    {
        public const int CRCDLLError = -1;
        public const int CRCNoError = 0;
        public const int CRCNotImplemented = 1;
        public const int CRCBadArguments = 2;
        public const int CRCNotAvailable = 3;
        public const int CRCUserCancel = 4;
        public const int CRCNotNeededReloadDocument = 5;
    }
} // BusinessObjects.CrystalReports.DotNetExternalCommand
