/*
 * Looks up a string by key in the "Translations" resource through WPFLocalizeExtension's shared
 * dictionary, using that dictionary's current culture, and returns a readable marker if the lookup
 * throws.
 */
using WPFLocalizeExtension.Engine;


namespace PelvaNia.AT_AU.Util.Resources
{
    public class Localization
    {
        public static string GetString(string resourceKey)
        {
            string resourceValue;
            try
            {
                resourceValue = LocalizeDictionary.Instance.GetLocalizedObject<string>("PelvaNia.AT_AU.Util.Resources", "Translations", resourceKey, LocalizeDictionary.Instance.Culture);                
            }
            catch
            {
                // Any exception lands here, so key "Save" yields "Save - Localization Key Missing"
                // instead of failing.
                resourceValue =string.Format("{0} - Localization Key Missing", resourceKey);
            }

            return resourceValue;
        }
    }
}
