/*
 * Loads .NET classes from assembly files and hands the instances, or values read from them, to COM
 * callers. GetObject does all the loading: it resolves a bare file name against the component's
 * own directory, loads the file with Assembly.LoadFrom and creates the class, turning each failure
 * into an exception with a message. The other members build an assembly path from a
 * caller-supplied folder, call GetObject, and then drive the result through late binding or
 * reflection. SetIntegratorAssemly stores a library and class name that Integrator passes on, so
 * it must be called before Integrator for those values to take effect.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using BRARARIO.NET4.COM.My;
using BRARARIO.NET45.COM;

namespace BRARARIO.NET4.COM
{
    /// <summary>
    /// COM clients can create this class by this ProgId.
    /// </summary>
    [System.Runtime.InteropServices.ProgId("SI.NET4.COM.Bridge")]
    public class Bridge
    {

        /// <summary>
        /// Stays null until SetIntegratorAssemly runs, which makes Integrator call
        /// LoadLicenseIntegrationLibrary with no arguments.
        /// </summary>
        private string mstrIntegratorDLL;
        /// <summary>
        /// Sent along with mstrIntegratorDLL, but never checked itself, so it may be null or empty
        /// while the DLL name is set.
        /// </summary>
        private string mstrIntegratorClass;

        public Bridge()
        {
        }

        /// <summary>
        /// With the new Evdavia8 Integrator DLL in place we need to be able to advise it of the assembly and class that it must load updates from
        /// </summary>
        public void SetIntegratorAssemly(string IntegratorDLL, string IntegratorClass)
        {
            mstrIntegratorDLL = IntegratorDLL;
            mstrIntegratorClass = IntegratorClass;
        }

        /// <summary>
        /// The Integrator class is passed back so that the caller can load/register new Evdavia8 integration capability.
        /// </summary>
        public object Integrator(string Path)
        {
            object oIntegrator = default;
            try
            {
                // A backslash is added here, so unlike the MetabaseUpdates indexer, Path should
                // not end with one. For example, C:\App becomes C:\App\ followed by the SDK file
                // name.
                oIntegrator = GetObject(Path + "\\Evdavia.NET.Integration.SDK.dll", "Evdavia.NET.Integration.SDK.Integrator");
                // A null or empty library name selects the call with no arguments. Only a
                // non-empty name is sent, together with the class name.
                if (!string.IsNullOrEmpty(mstrIntegratorDLL))
                {
                    object[] args = new object[] { mstrIntegratorDLL, mstrIntegratorClass };
                    bool[] copyBack = new bool[] { true, true };
                    // The final true tells the binder to ignore any return value from
                    // LoadLicenseIntegrationLibrary.
                    NewLateBinding.LateCall(oIntegrator, null, "LoadLicenseIntegrationLibrary", args, null, null, copyBack, true);
                    // After the call, the binder leaves a flag true only for a parameter the
                    // target took by reference. The field is refreshed from args only in that
                    // case, so a ByRef change to either name is kept for later calls.
                    if (copyBack[0])
                        mstrIntegratorDLL = (string)Conversions.ChangeType(args[0], typeof(string));
                    if (copyBack[1])
                        mstrIntegratorClass = (string)Conversions.ChangeType(args[1], typeof(string));
                }
                else
                {
                    NewLateBinding.LateCall(oIntegrator, null, "LoadLicenseIntegrationLibrary", new object[] { }, null, null, null, true);
                }
            }
            catch (Exception exception)
            {
                // SetProjectError records the exception in the VB Err state. The new exception
                // then carries exception.ToString(), including the inner stack trace, in its
                // message text.
                ProjectData.SetProjectError(exception);
                throw new Exception("Exception occurred in Evdavia.NET4.COM.Bridge.Integrator:" + Environment.NewLine + Environment.NewLine + exception.ToString());
            }
            if (oIntegrator == null)
            {
                throw new Exception("Integrator component not loaded");
            }
            return oIntegrator;
        }

        /// <summary>
        /// Returns an ImportFile object.
        /// </summary>
        public object ImportFile(string Path, string File)
        {
            object oImport, functionReturnValue = default;
            try
            {
                // File is the only constructor argument, so GetObject creates the class through
                // its argument-taking CreateInstance overload rather than the default constructor.
                oImport = GetObject(Path + @"\Evdavia.NET.dll", "Evdavia.NET.ImportFile", new object[] { File });
            }
            catch (Exception exception)
            {
                ProjectData.SetProjectError(exception);
                throw new Exception("Exception occurred in Evdavia.NET4.COM.Bridge4.ImportFile:" + Environment.NewLine + Environment.NewLine + exception.ToString());
            }
            if (oImport == null)
            {
                throw new Exception("ImportFile component not loaded");
            }
            // Reads seventeen properties by name through late binding and copies them into an
            // ImportFileInfo, so the caller gets a plain value object instead of the loaded
            // instance. The arguments are positional and must follow the ImportFileInfo
            // constructor's order. Revision and TemplateSize go through ToLong, and every other
            // property through ToString. This step is outside the try block, so its failures are
            // not wrapped like those above.
            functionReturnValue = new ImportFileInfo(Conversions.ToString(NewLateBinding.LateGet(oImport, null, "Name", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "Checksum", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "Company", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "CreationDate", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "ExportLibVersion", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "OriginalConnection", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "OriginalConnectionType", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "ReportName", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "FilePath", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "ReportType", new object[] { }, null, null, null)), Conversions.ToLong(NewLateBinding.LateGet(oImport, null, "Revision", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "SourceContainer", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "SystemType", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "TemplateName", new object[] { }, null, null, null)), Conversions.ToLong(NewLateBinding.LateGet(oImport, null, "TemplateSize", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "TargetFolder", new object[] { }, null, null, null)), Conversions.ToString(NewLateBinding.LateGet(oImport, null, "TargetConnection", new object[] { }, null, null, null)));
            return functionReturnValue;
        }

        /// <summary>
        /// Returns the path that this component is currently running in.
        /// </summary>
        public string WhereAmI()
        {
            // GetObject uses this same directory for assembly names that contain no backslash.
            return MyProject.Application.Info.DirectoryPath;
        }

        /// <summary>
        /// Get an array of Updates from Evdavia so that the client application can alter the behaviour of Evdavia.
        /// </summary>
        [IndexerName("MetabaseUpdates")]
        public object this[string Path]
        {
            // Path is joined with no separator, so it must end with a backslash. For example,
            // "C:\App\" gives "C:\App\Evdavia.NET.Metabase.dll".
            get
            {
                var oUpdates = GetObject(Path + "Evdavia.NET.Metabase.dll", "Evdavia.NET.Metabase.Updates");
                // All is invoked through the interface type found on the instance rather than
                // through the class type. GetInterface returns null when the instance does not
                // implement that interface.
                return oUpdates.GetType().GetInterface("Evdavia.NET.Interfaces.Metabase.IMetabaseUpdateSet").InvokeMember("All", BindingFlags.InvokeMethod, null, oUpdates, null);
            }
        }

        public object SQLPlanner(string Path)
        {
            // C# does not allow this to be passed by ref inside a class, so a local copy is made
            // for the SQLPlannerBridge constructor's ref parameter.
            var BridgeRef = this;
            return new SQLPlannerBridge(ref BridgeRef, Path);
        }

        public object ResourceStrings(string DLLPath, string FileName)
        {
            // FileName is the only argument to Strings. DLLPath is joined with no separator, so it
            // needs a trailing backslash.
            object[] args = new[] { FileName };
            var oStrings = GetObject(DLLPath + "Evdavia.NET.Globalization.dll", "Evdavia.NET.Globalization.Resources");
            // The cast expects a two-dimensional string array, and any other return type throws
            // InvalidCastException.
            string[,] StringsFile = (string[,])oStrings.GetType().InvokeMember("Strings", BindingFlags.InvokeMethod, null, oStrings, args);
            oStrings = null;
            return StringsFile;
        }

        /// <summary>
        /// Get a .Net object from an assembly so that the bridge can use it to pass back instances of objects.
        /// </summary>
        public object GetObject(string Assembly, string ClassID, object[] argstopass = null)
        {
            try
            {
                string AssemblyPath;
                // Any backslash marks the argument as a path, and it is used as given, even when
                // relative. A bare name such as X.dll is looked for in the component's own
                // directory.
                if ((Assembly.Contains(@"\")))
                {
                    AssemblyPath = Assembly;
                }
                else
                {
                    AssemblyPath = MyProject.Application.Info.DirectoryPath + @"\" + Assembly;
                }
                // A missing file is reported with the resolved path before any load is attempted.
                if (File.Exists(AssemblyPath))
                {
                    System.Reflection.Assembly AssemblyRef = null;
                    try
                    {
                        AssemblyRef = System.Reflection.Assembly.LoadFrom(AssemblyPath);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        // The new exception carries only ex.Message from the load failure, not the
                        // inner exception.
                        throw new Exception(string.Format("Could not load the assembly {0}. \\n\\l \\n\\l {1}", AssemblyPath, ex.Message));
                    }

                    object oReturn = null;
                    try
                    {
                        // With no arguments, the class name is matched ignoring case and the
                        // default constructor is used. With arguments, the match is case-sensitive
                        // and argstopass is handed to the constructor.
                        if (argstopass is null)
                        {
                            oReturn = AssemblyRef.CreateInstance(ClassID, true);
                        }
                        else
                        {
                            oReturn = AssemblyRef.CreateInstance(ClassID, false, BindingFlags.CreateInstance, null, argstopass, null, null);
                        }

                        // CreateInstance returns null when the assembly has no type of that name.
                        // That case becomes an exception here, which the catch below wraps again,
                        // so this method never returns null.
                        if (oReturn is null)
                        {
                            throw new Exception(string.Format("Failed to get an instance of the Class {0} from {1}", ClassID, AssemblyPath));
                        }
                        AssemblyRef = null;
                        return oReturn;
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        throw new Exception(string.Format("Coluld not load the Class {0} from the the assembly {1}. \\n\\l \\n\\l  {2}", ClassID, AssemblyPath, ex.Message));
                    }
                }
                else
                {
                    throw new Exception(string.Format("The assembly {0} could not be found.", AssemblyPath));
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                // Every failure arrives here already wrapped with a message from above, and this
                // same exception object is passed on to the caller.
                throw ex;
            }
        }
    }
}
