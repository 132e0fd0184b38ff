// Stands in for WPFLocalizeExtension's {lex:Loc Assembly:Dictionary:Key} markup extension.
using System;
using System.Windows.Markup;
using WPFLocalizeExtension.Engine;

[assembly: XmlnsDefinition("http://wpflocalizeextension.codeplex.com", "WPFLocalizeExtension.Extensions")]

namespace WPFLocalizeExtension.Extensions
{
    public class LocExtension : MarkupExtension
    {
        public LocExtension() { }
        public LocExtension(string key) { Key = key; }

        public string Key { get; set; }

        public override object ProvideValue(IServiceProvider serviceProvider)
        {
            string[] parts = (Key ?? "").Split(':');
            if (parts.Length != 3) return Key;
            var dict = LocalizeDictionary.Instance;
            return dict.GetLocalizedObject<object>(parts[0], parts[1], parts[2], dict.Culture);
        }
    }
}
