using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// One [section] of an ini file: its keys in file order and their values.
    /// </summary>
    public sealed class IniSection
    {
        private readonly List<string> _keys = new List<string>();
        private readonly Dictionary<string, string> _values = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public IniSection(string sectionName)
        {
            SectionName = sectionName;
        }

        public string SectionName { get; }

        public IEnumerable<string> Keys => _keys;

        /// <summary>
        /// The value of a key, or null when the section does not hold it.
        /// </summary>
        public string this[string key]
        {
            get => _values.TryGetValue(key, out var value) ? value : null;
            set
            {
                if (!_values.ContainsKey(key)) _keys.Add(key);
                _values[key] = value;
            }
        }
    }

    /// <summary>
    /// A read-only ini file in the Windows ANSI code page: "[section]" lines, "key=value" lines, ';'
    /// comment lines.
    /// </summary>
    public sealed class IniFile
    {
        private readonly List<IniSection> _sections = new List<IniSection>();

        public IniFile(string fileName)
        {
            IniSection section = null;
            foreach (var raw in File.ReadAllLines(fileName, Encoding.GetEncoding(1252)))
            {
                var line = raw.Trim();
                if (line.Length == 0 || line.StartsWith(";")) continue;
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    section = this[line.Substring(1, line.Length - 2).Trim()];
                    if (!_sections.Contains(section)) _sections.Add(section);
                    continue;
                }
                var index = line.IndexOf('=');
                if (section == null || index <= 0) continue;
                section[line.Substring(0, index).Trim()] = line.Substring(index + 1).Trim();
            }
        }

        public IEnumerable<IniSection> Sections => _sections;

        /// <summary>
        /// The named section; a section the file lacks comes back empty.
        /// </summary>
        public IniSection this[string sectionName] =>
            _sections.FirstOrDefault(s => string.Equals(s.SectionName, sectionName, StringComparison.OrdinalIgnoreCase)) ?? new IniSection(sectionName);
    }

    /// <summary>
    /// A value made of "name=value" pairs separated by ';', such as a server entry.
    /// </summary>
    public sealed class NameValuePairs
    {
        private readonly Dictionary<string, string> _pairs = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
        private string _value;

        public string Value
        {
            get => _value;
            set
            {
                _value = value;
                _pairs.Clear();
                foreach (var pair in (value ?? string.Empty).Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries))
                {
                    var index = pair.IndexOf('=');
                    if (index > 0) _pairs[pair.Substring(0, index).Trim()] = pair.Substring(index + 1);
                }
            }
        }

        /// <summary>
        /// The value of a name, or null when the pairs do not hold it.
        /// </summary>
        public string this[string name] => _pairs.TryGetValue(name, out var value) ? value : null;
    }
}
