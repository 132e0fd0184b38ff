using System;
using System.Drawing;
using BusinessObjects.CrystalReports.DotNetExternalCommand;

// A command library as a report engine's plug-in folder holds it: two commands, one of which
// needs an argument.
public class SamplePlugIn : ICommandDll
{
    public static int Done;

    class Command : ICommand
    {
        public string Name; public int Id;
        public string getDisplayName() { return Name; }
        public int getCommandID() { return Id; }
        public Bitmap getBitmap() { return null; }
        public Bitmap getLargeBitmap() { return null; }
        public string getDescription() { return Name + " the report"; }
        public int getMenuType() { return CRMenuType.CRCAddInsMenu; }
    }

    public int initialize(ushort version) { return version == 0x300 ? CRCError.CRCNoError : CRCError.CRCDLLError; }
    public void terminate() { }
    public string getLastErrorString() { return ""; }
    public ICommand[] getAllCommands()
    {
        return new ICommand[] { new Command { Name = "Export", Id = 1 }, new Command { Name = "Mail", Id = 2 } };
    }
    public int canDoCommand(int CmdID, object[] arguments)
    {
        return CmdID == 2 && (arguments == null || arguments.Length == 0) ? CRCError.CRCBadArguments : CRCError.CRCNoError;
    }
    public int doCommand(int CmdID, object[] arguments) { Done = CmdID; return CRCError.CRCNoError; }
    public string getDisplayName() { return "Sample commands"; }
}
