/*
 * Exposes command assemblies to COM clients. CommandDllManager scans directories for files
 * matching a pattern, loads each file as an assembly and creates every public concrete class
 * implementing ICommandDll. It wraps each instance in ICommandDllInternalImpl, which forwards
 * calls to the loaded object. Its getAllCommands further wraps each ICommand in
 * ICommandInternalImpl, so COM callers receive bitmap handles instead of managed bitmaps.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
namespace DotNetExternalCommandAdapter
{
    public class CRCVersion
    {
        /// <summary>
        /// Version that getVersion reports. It is not passed to initialize, which forwards whatever
        /// version the caller supplies.
        /// </summary>
        public const UInt16 CRCCurVersion = 0x300;
    }
    public class ICommandDllInternalImpl : ICommandDllInternal
    {
        private BusinessObjects.CrystalReports.DotNetExternalCommand.ICommandDll pCommandDll;
        public ICommandDllInternalImpl(BusinessObjects.CrystalReports.DotNetExternalCommand.ICommandDll pCommandDll_)
        {
            pCommandDll = pCommandDll_;
        }
        public int initialize(UInt16 version)
        {
            return pCommandDll.initialize(version);
        }
        public void terminate()
        {
            pCommandDll.terminate();
        }
        public UInt16 getVersion()
        {
            return CRCVersion.CRCCurVersion;
        }
        public String getLastErrorString()
        {
            return pCommandDll.getLastErrorString();
        }
        /// <summary>
        /// A null from the command assembly stays null. Otherwise each command is wrapped
        /// one-to-one in the same order, so an empty array yields an empty array.
        /// </summary>
        public ICommandInternal[] getAllCommands()
        {
            BusinessObjects.CrystalReports.DotNetExternalCommand.ICommand[] cmds = pCommandDll.getAllCommands();
            if (cmds != null)
            {
                ICommandInternalImpl[] cmdsInternal = new ICommandInternalImpl[cmds.Length];
                for (int i = 0; i < cmds.Length; ++i)
                {
                    cmdsInternal[i] = new ICommandInternalImpl(cmds[i]);
                }
                return cmdsInternal;
            }
            return null;
        }
        public int canDoCommand(int CmdID, object[] arguments)
        {
            return pCommandDll.canDoCommand(CmdID, arguments);
        }
        public int doCommand(int CmdID, object[] arguments)
        {
            return pCommandDll.doCommand(CmdID, arguments);
        }
        public String getDisplayName()
        {
            return pCommandDll.getDisplayName();
        }
    }
    /// <summary>
    /// With ClassInterfaceType.None, COM clients that create this class through the ProgId see only
    /// ICommandDllManager.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("E24F1EEE-DE19-4206-87C6-D1EC766DAA7F")]
    [ProgId("DotNetExternalCommandAdapter.Manager")]
    public class CommandDllManager : ICommandDllManager
    {
        /// <summary>
        /// Returns a new instance only for a public, non-abstract class that implements the named
        /// interface, using its parameterless constructor. Any exception, such as a missing
        /// constructor, is swallowed and gives null, so that type is skipped.
        /// </summary>
        private Object CreateObject(System.Reflection.Assembly asm, String className, String requiredInterfaceName)
        {
            try
            {
                Type type = asm.GetType(className);
                if ((type != null) && (type.IsClass == true) && (type.IsPublic == true) && (type.IsAbstract == false) &&
                    (type.GetInterface(requiredInterfaceName) != null))
                    return Activator.CreateInstance(type, null);
                else
                    return null;
            }
            catch (Exception)
            {
            }
            return null;
        }
        public ICommandDllInternal[] loadAllAssemblies(String pattern, String searchdirs)
        {
            try
            {
                char[] delimiters = { ';' };
                // Directories are separated by ';', so "a;b" scans two directories in order.
                String[] searchdirsArr = searchdirs.Split(delimiters);
                foreach (String searchdir in searchdirsArr)
                {
                    String[] Files;
                    try
                    {
                        Files = System.IO.Directory.GetFiles(searchdir, pattern);
                    }
                    catch (Exception)
                    {
                        // A missing, empty or invalid directory entry is skipped instead of
                        // aborting the scan.
                        continue;
                    }
                    foreach (String File in Files)
                    {
                        // A load failure here, such as a file that is not a .NET assembly, is not
                        // caught per file and ends the whole scan through the outer handler.
                        System.Reflection.Assembly asm = System.Reflection.Assembly.LoadFile(File);
                        Type[] types = asm.GetExportedTypes();
                        foreach (Type type in types)
                        {
                            BusinessObjects.CrystalReports.DotNetExternalCommand.ICommandDll icd = CreateObject(asm, type.FullName, "BusinessObjects.CrystalReports.DotNetExternalCommand.ICommandDll") as BusinessObjects.CrystalReports.DotNetExternalCommand.ICommandDll;
                            if (icd != null)
                            {
                                ICommandDllInternalImpl icdi = new ICommandDllInternalImpl(icd);
                                commandDlls.Add(icdi);
                            }
                        } // for each type
                    }
                }
            }
            catch (Exception ex)
            {
                // Any error outside the per-directory catch, including a null searchdirs, surfaces
                // as DotNetExternalCommandException.
                throw new BusinessObjects.CrystalReports.DotNetExternalCommand.DotNetExternalCommandException(ex.Message, ex);
            }
            // The list lives on the instance, so each call returns every wrapper added by this
            // call and by earlier ones.
            return (ICommandDllInternal[])commandDlls.ToArray(typeof(ICommandDllInternal));
        } // loadAssembly
        private ArrayList commandDlls = new ArrayList();
    } // class manager
} // DotNetExternalCommandAdapter namespace
