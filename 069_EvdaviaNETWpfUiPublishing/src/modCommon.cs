/*
 * Shared helpers for localized strings, the UI font and message boxes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Evdavia.NET.WpfUi.Publishing
{
    internal class LangResource
    {
        /// <summary>
        /// Looks up an object stored in AppDomain data under "GlobalResourceForOtherDesignerDLLs"
        /// and calls its GetResValue(key, defaultValue) by reflection. With no such object, the
        /// default is returned. If the call returns null, the result is an empty string, not the
        /// default.
        /// </summary>
        internal static string GetResValue(string key,string defaultValue)
        {
            // Try getting the resource through designer
            object objLangSync = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs");
            if (objLangSync != null)
            {
                // Late-bound call: the object's type needs a public GetResValue method that
                // accepts two strings, or InvokeMember throws.
                object strLangValue = objLangSync.GetType().InvokeMember("GetResValue", System.Reflection.BindingFlags.InvokeMethod, null, objLangSync, new object[] { key, defaultValue });
                if (strLangValue != null)
                    return strLangValue.ToString();
                else
                    return "";
            }
            else
                return defaultValue;
        }
    }
    public static class modCommon
    {
        public static Font GetSegoeFont()
        {
            // Returns a new Font on each call, Segoe UI 8.5 point regular, which the caller owns
            // and disposes.
            return new Font("Segoe UI", 8.5F, FontStyle.Regular, GraphicsUnit.Point, Convert.ToByte(0));
        }

        public static void AppInfoError(string ex, string Title)
        {
            // Both AppInfoError overloads show the Asterisk icon, while the AppErrorHandler
            // overloads show Warning.
            System.Windows.Forms.MessageBox.Show(ex, Title, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }
        public static void AppInfoError(Exception ex, string Title)
        {
            System.Windows.Forms.MessageBox.Show(ex.Message, Title, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
        }
        public static void AppErrorHandler(Exception ex)
        {
            // Without a caller-supplied header, the title is the localized unexpected-error text.
            string Title = LangResource.GetResValue("PUBLISHUI_APPERRHANDLER_TITLE", "An unexpected error has occurred");
            System.Windows.Forms.MessageBox.Show(ex.Message, Title, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        public static void AppErrorHandler(Exception ex, string Header)
        {
            System.Windows.Forms.MessageBox.Show(ex.Message, Header, System.Windows.Forms.MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
    }
}
