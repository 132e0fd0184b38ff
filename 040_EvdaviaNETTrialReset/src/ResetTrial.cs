/*
 * Shows a machine key on the console, waits for a keypress, then loads an integration SDK assembly
 * by reflection and calls ResetTrial on its Launcher object. The key is the first processor's WMI
 * processor ID, or the machine name when that ID is empty. GetObject finds the assembly path,
 * loads it and creates the integrator, turning each failure into an exception with a message. Main
 * invokes LoadLicenseIntegrationLibrary before reading Launcher. Any exception reaching Main is
 * printed and ends the run with exit code 1.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Management;

namespace Evdavia.NET.Trial.Reset
{
    class ResetTrial
    {
        /// <summary>
        /// Exit codes returned by Main: 0 after ResetTrial returns, 1 when any exception is caught.
        /// </summary>
        public enum eReturnCodes
        {
            eSuccess = 0,
            eFaile = 1
        }


        static int Main(string[] args)
        {
            try
            {
                string key = GetProcessorID();
                // An empty ID, as when WMI lists no processor, falls back to the machine name so a
                // key is always shown.
                if(key.Length <=0)
                {
                    key = System.Environment.MachineName;     
                }

                object sdkIntegrator = null;
                object Launcher = null;

                // The bare file name has no backslash, so GetObject looks for it in this program's
                // own folder.
                sdkIntegrator = GetObject("Evdavia.NET.Integration.SDK.dll", "Evdavia.NET.Integration.SDK.Integrator");
                sdkIntegrator.GetType().InvokeMember("LoadLicenseIntegrationLibrary", BindingFlags.InvokeMethod, null, sdkIntegrator, null);

                Console.WriteLine("Please provide this Key to the Help Desk to obtain a Pin Code and then press any key to continue.");
                Console.WriteLine(System.Environment.NewLine);
                Console.WriteLine(key);
                Console.WriteLine();
                // ResetTrial runs only after the user has noted the key and pressed a key.
                Console.ReadKey();

                // With no compile-time reference to the SDK types, the Launcher property is read
                // late-bound and its method is invoked the same way.
                Launcher = sdkIntegrator.GetType().InvokeMember("Launcher", BindingFlags.GetProperty, null, sdkIntegrator, null);
                Launcher.GetType().InvokeMember("ResetTrial", BindingFlags.InvokeMethod, null, Launcher, null);
                Launcher = null;
                sdkIntegrator = null;
                return (int)eReturnCodes.eSuccess;
            }
            catch (Exception ex)
            {
                // The full exception text is printed, and ReadKey keeps the console open so it can
                // be read.
                Console.WriteLine(ex.ToString());
                Console.ReadKey();
                return (int)eReturnCodes.eFaile;
            }
        }

        static string getExecutingPath()
        {
            // CodeBase is a file URI, so its directory still carries the file: scheme; the Replace
            // calls remove it so a file name can be appended.
            return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase).Replace("file:\\", "").Replace("file:/", "/");
        }

        static string GetProcessorID()
        {
            string key = string.Empty;
            // Win32_Processor yields one instance per processor.
            ManagementClass mangnmt = new ManagementClass("win32_processor");
            ManagementObjectCollection mcol = mangnmt.GetInstances();
            try
            {
                foreach (ManagementObject objMO in mcol)
                {

                    // Only the first instance is read; the loop breaks right after taking its
                    // processorID.
                    if (string.IsNullOrEmpty(key))
                    {
                        key = objMO.Properties["processorID"].Value.ToString();
                        break;
                    }
                }
                return key.ToString();
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                mcol = null;
            }
        }

        static object GetObject(string Assembly, string ClassID)
        {
            System.Reflection.Assembly a = null;
            object o = null;
            string AssemblyPath = null;

            try
            {
                // A name containing a backslash is treated as a full path; otherwise it is joined
                // to the executable's directory.
                if (Assembly.Contains("\\"))
                {
                    AssemblyPath = Assembly;
                }
                else
                {
                    AssemblyPath = getExecutingPath() + "\\" + Assembly;
                }

                if (System.IO.File.Exists(AssemblyPath))
                {
                    try
                    {
                        a = System.Reflection.Assembly.LoadFile(AssemblyPath);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(String.Format("Could not load the assembly {0}. \\n\\l \\n\\l {1}", AssemblyPath, ex.Message));
                    }

                    try
                    {
                        // The type name is matched ignoring case; a null result becomes an
                        // exception, which the catch below rewraps with the class and path.
                        o = a.CreateInstance(ClassID, true);
                        if ((o == null))
                        {
                            throw new Exception(String.Format("Failed to get an instance of the Class {0} from {1}", ClassID, AssemblyPath));
                        }
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(String.Format("Coluld not load the Class {0} from the the assembly {1}. \\n\\l \\n\\l {2}", ClassID, AssemblyPath, ex.Message));
                    }
                }
                else
                {
                    throw new Exception(String.Format("The assembly {0} could not be found.", AssemblyPath));
                }

                // The instance is returned before the finally block clears the local, so the
                // caller still receives it.
                a = null;

                if (o == null)
                {
                    return null;
                }
                else
                {
                    return o;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
                a = null;
                o = null;
            }
        }
    }
}
