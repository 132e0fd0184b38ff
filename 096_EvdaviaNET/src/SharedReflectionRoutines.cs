/*
 * Calls a .NET method by name on a type found from its assembly-qualified name, such as
 * ObvoLor.PLRepOut, ObvoLor. GetNETLibrary creates an instance through the type's public
 * parameterless constructor, and CallNETObjectProc invokes the named method on it. Each call
 * creates a new instance.
 */
using System;
using System.Reflection;

namespace Evdavia.NET
{
    internal abstract class SharedReflectionRoutines
    {
        public static object GetNETLibrary(string assemblyName, ref System.Type objType)
        {

            System.Type objBase = null;
            try
            {

                // Type.GetType returns null when the type or its assembly cannot be found. That
                // case and any constructor failure are rethrown as a new Exception that holds only
                // the message.
                objBase = Type.GetType(assemblyName);
                if (objBase == null)
                {
                    throw new Exception("The type [" + assemblyName + "] could not be loaded.");
                }
                else
                {
                    object objObject = Activator.CreateInstance(objBase);
                    objType = objBase;
                    return objObject;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Could not instantiate object {0}. The error returned was:{2}{2}{1}", assemblyName, ex.Message, Environment.NewLine));
            }
            finally
            {
                objBase = null;
            }
        }


        public static object CallNETObjectMethod(string classID, string methodName, object[] args)
        {
            return CallNETObjectProc(classID, methodName, BindingFlags.InvokeMethod, args);
        }

        private static object CallNETObjectProc(string classID, string methodName, BindingFlags procType, object[] args)
        {
            object objRet = null;
            System.Type objBase = null;

            objRet = GetNETLibrary(classID, ref objBase); // Assembly qualified name of the desired type

            // Exceptions thrown inside the invoked method arrive wrapped in a
            // TargetInvocationException, which ImportFile unwraps.
            return objBase.InvokeMember(methodName, procType, null, objRet, //Instance of Object to invoke it on
                args); //Array of values for args
        }
    }
}
