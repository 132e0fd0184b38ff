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
                object tempVal = globalLanguageResource.GetType().InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, null, globalLanguageResource, new object[]{key, defaultValue});
                if ((tempVal != null))
                {
                    return tempVal.ToString();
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
