/*
 * Looks up localized text from a resource object stored in the application domain's
 * GlobalResourceForOtherDesignerDLLs data slot, calling that object's GetResValue by late binding.
 */
using System;

namespace Evdavia.NET.Publishing
{
    public class LangResource
    {
        public static string GetResValue(string key, string defaultValue)
        {
            object globalLanguageResource = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs");
            if (globalLanguageResource != null)
            {
                object resValue = globalLanguageResource.GetType().InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, null, globalLanguageResource, new object[]{key, defaultValue});
                // When the resource object exists but returns null, the result is an empty string,
                // not the default. The default is returned only when no resource object is
                // registered.
                if ((resValue != null))
                {
                    return resValue.ToString();
                }
                else
                {
                    return "";
                }
            }
            else
            {
                return defaultValue;
            }
        }
    }
}
