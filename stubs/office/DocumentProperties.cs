// Stands in for Office's document properties (office.dll): a workbook's custom properties, each a
// name with a value, added, read by position or name, enumerated and deleted.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Microsoft.Office.Core
{
    public class DocumentProperties : IEnumerable
    {
        internal readonly List<DocumentProperty> List = new List<DocumentProperty>();

        public int Count => List.Count;

        /// <summary>1-based position or name; a missing one is an invalid argument, as in Office.</summary>
        public DocumentProperty this[object Index] =>
            (Index is string s ? List.Find(p => string.Equals(p.Name, s, StringComparison.OrdinalIgnoreCase)) : List.ElementAtOrDefault(Convert.ToInt32(Index) - 1))
            ?? throw new ArgumentException("Invalid procedure call or argument");

        public DocumentProperty Add(string Name, bool LinkToContent, object Type = null, object Value = null, object LinkSource = null)
        {
            var p = new DocumentProperty(this, Name, Value, Type == null ? MsoDocProperties.msoPropertyTypeString : (MsoDocProperties)Convert.ToInt32(Type));
            List.Add(p);
            return p;
        }

        public IEnumerator GetEnumerator() => List.ToArray().GetEnumerator();
    }

    public class DocumentProperty
    {
        private readonly DocumentProperties _owner;
        internal DocumentProperty(DocumentProperties owner, string name, object value, MsoDocProperties type) { _owner = owner; Name = name; Value = value; Type = type; }

        public string Name { get; set; }
        public object Value { get; set; }
        public MsoDocProperties Type { get; set; }
        public bool LinkToContent => false;
        public void Delete() => _owner.List.Remove(this);
    }

    public enum MsoDocProperties
    {
        msoPropertyTypeNumber = 1,
        msoPropertyTypeBoolean = 2,
        msoPropertyTypeDate = 3,
        msoPropertyTypeString = 4,
        msoPropertyTypeFloat = 5
    }
}
