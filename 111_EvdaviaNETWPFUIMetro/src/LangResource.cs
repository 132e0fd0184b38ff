/*
 * Looks up a text value by key through an object stored in the current AppDomain's data slot, and
 * uses the caller's default when nothing is stored there.
 */
using System;

namespace Evdavia.NET.WPFUI.Metro
{
    class LangResource
    {
        internal static string GetResValue(string key, string defaultValue)
        {
            object objResValue = System.AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs");
            if (objResValue != null)
            {
                // This is a late-bound call, so the stored object must have a matching
                // GetResValue(key, defaultValue) method.
                object objForm = objResValue.GetType().InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, null, objResValue, new object[] { key, defaultValue });
                if (objForm != null)
                {
                    return objForm.ToString();
                }
                else
                {
                    // A null result becomes an empty string, not defaultValue.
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
