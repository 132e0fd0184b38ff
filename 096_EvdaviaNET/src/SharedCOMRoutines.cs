/*
 * Calls a method on a COM object by name. GetCOMLibrary creates an instance from a ProgID, and
 * CallCOMObjectMethod invokes the named method on that fresh instance with the given arguments.
 * Each call creates a new object.
 */
using System;
using System.Reflection;

namespace Evdavia.NET
{
    internal abstract class SharedCOMRoutines
    {
        public static object GetCOMLibrary(string classID, ref System.Type objType)
        {

            System.Type objBase = null;
            try
            {

                // A null result means the ProgID is not registered. That case and any creation
                // error are rethrown with the ProgID, followed by two line breaks and the original
                // message.
                objBase = Type.GetTypeFromProgID(classID);
                if (objBase == null)
                {
                    throw new Exception("The type [" + classID + "] could not be loaded.");
                }
                else
                {
                    object objObject = Activator.CreateInstance(objBase);
                    // objType is set only after creation succeeds.
                    objType = objBase;
                    return objObject;
                }
            }
            catch (Exception ex)
            {
                throw new Exception(String.Format("Could not Create Object {0}. The error returned was:{2}{2}{1}", classID, ex.Message, Environment.NewLine));
            }
            finally
            {
                objBase = null;
            }
        }


        public static object CallCOMObjectMethod(string classID, string methodName, object[] args)
        {
            return CallCOMObjectProc(classID, methodName, BindingFlags.InvokeMethod, args);
        }

        private static object CallCOMObjectProc(string classID, string methodName, BindingFlags procType, object[] args)
        {
            object objRet = null;
            System.Type objBase = null;

            objRet = GetCOMLibrary(classID, ref objBase); // ProgID of desired COM component

            // A late-bound call whose return value is passed back as object.
            return objBase.InvokeMember(methodName, procType, null, objRet, //Instance of Object to invoke it on
                args); //Array of values for args
        }
    }
}
