// Stands in for WPFLocalizeExtension's LocalizeDictionary: looks strings up in the embedded
// "<Assembly>.<Dictionary>" resources of a loaded assembly for the current culture.
using System;
using System.Globalization;
using System.Linq;
using System.Reflection;
using System.Resources;

namespace WPFLocalizeExtension.Engine
{
    public class LocalizeDictionary
    {
        public static LocalizeDictionary Instance { get; } = new LocalizeDictionary();

        public CultureInfo Culture { get; set; } = CultureInfo.CurrentUICulture;

        public T GetLocalizedObject<T>(string resourceAssembly, string resourceDictionary, string resourceKey, CultureInfo cultureToUse)
        {
            Assembly asm = AppDomain.CurrentDomain.GetAssemblies().FirstOrDefault(a => a.GetName().Name == resourceAssembly)
                           ?? Assembly.Load(resourceAssembly);
            var rm = new ResourceManager(resourceAssembly + "." + resourceDictionary, asm);
            object value = rm.GetObject(resourceKey, cultureToUse);
            if (value == null)
                throw new ArgumentException("No resource '" + resourceKey + "' in " + resourceAssembly + ":" + resourceDictionary, "resourceKey");
            return (T)value;
        }
    }
}
