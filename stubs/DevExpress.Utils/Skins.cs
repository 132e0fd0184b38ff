// Stand-in for DevExpress.Utils (DevExpress WinForms): skins and the look and feel. Skins are names
// only: the register keeps each skin's name and gallery group, and the look and feel keeps the
// active skin name and tells listeners when it changes.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Reflection;

namespace DevExpress.Skins
{
    public class SkinContainer
    {
        public SkinContainer(string skinName, string group)
        {
            SkinName = skinName;
            Group = group;
        }

        public string SkinName { get; }
        public string Group { get; }
    }

    public class SkinManager
    {
        public const string StandardGroup = "Standard Skins";
        public const string CustomGroup = "Custom Skins";

        private readonly List<SkinContainer> _skins = new List<SkinContainer>
        {
            new SkinContainer("Basic", StandardGroup),
            new SkinContainer("Office 2013", StandardGroup),
            new SkinContainer("Office 2019 Colorful", StandardGroup),
            new SkinContainer("WXI", StandardGroup),
        };

        public static SkinManager Default { get; } = new SkinManager();

        public static bool FormSkinsEnabled { get; private set; }

        public static void EnableFormSkins() => FormSkinsEnabled = true;

        public IList<SkinContainer> Skins => _skins.AsReadOnly();

        public SkinContainer GetSkin(string name) =>
            _skins.FirstOrDefault(s => string.Equals(s.SkinName, name, StringComparison.OrdinalIgnoreCase));

        /// <summary>Adds a skin name to a gallery group; a name already known is left alone.</summary>
        public void RegisterSkin(string name, string group)
        {
            if (GetSkin(name) == null) _skins.Add(new SkinContainer(name, group));
        }

        /// <summary>
        /// Registers the skins a skin assembly names: each public class of DevExpress.UserSkins
        /// with SkinInfo string-array properties, whose first entry is the skin name.
        /// </summary>
        public bool RegisterAssembly(Assembly assembly)
        {
            var found = false;
            foreach (var type in assembly.GetExportedTypes().Where(t => t.Namespace == "DevExpress.UserSkins" && t.IsClass && !t.IsAbstract))
            {
                var properties = type.GetProperties(BindingFlags.Public | BindingFlags.Instance)
                    .Where(p => p.Name.StartsWith("SkinInfo", StringComparison.Ordinal) && p.PropertyType == typeof(string[]))
                    .ToList();
                if (properties.Count == 0 || type.GetConstructor(Type.EmptyTypes) == null) continue;
                var instance = Activator.CreateInstance(type);
                foreach (var property in properties)
                {
                    if (property.GetValue(instance) is string[] info && info.Length > 0 && !string.IsNullOrEmpty(info[0]))
                    {
                        RegisterSkin(info[0], CustomGroup);
                        found = true;
                    }
                }
            }
            return found;
        }
    }

    public static class CommonColors
    {
        public const string DisabledControl = "DisabledControl";
        public const string Highlight = "Highlight";
        public const string Control = "Control";
        public const string ControlText = "ControlText";
        public const string Window = "Window";
        public const string WindowText = "WindowText";
    }

    /// <summary>A skin's colours: the system colours of the same names.</summary>
    public class SkinColors
    {
        public Color GetColor(string name) => name == CommonColors.DisabledControl ? SystemColors.GrayText : Color.FromName(name);
    }

    public class Skin
    {
        public Skin(string name) { Name = name; }

        public string Name { get; }

        public SkinColors Colors { get; } = new SkinColors();
    }

    public static class CommonSkins
    {
        public static Skin GetSkin(LookAndFeel.UserLookAndFeel lookAndFeel) => new Skin(lookAndFeel.ActiveSkinName);
    }
}

namespace DevExpress.LookAndFeel
{
    public enum LookAndFeelStyle { Flat, UltraFlat, Style3D, Office2003, Skin }

    public class UserLookAndFeel
    {
        private string _skinName = "Basic";

        public static UserLookAndFeel Default { get; } = new UserLookAndFeel();

        public string SkinName
        {
            get => _skinName;
            set
            {
                if (string.Equals(_skinName, value, StringComparison.Ordinal)) return;
                _skinName = value;
                StyleChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public string ActiveSkinName => _skinName;

        public LookAndFeelStyle Style { get; set; } = LookAndFeelStyle.Skin;

        public bool UseDefaultLookAndFeel { get; set; } = true;

        public void SetSkinStyle(string skinName) => SkinName = skinName;

        public event EventHandler StyleChanged;
    }
}
