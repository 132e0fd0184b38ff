using System.Collections.Generic;

namespace System
{
    /// <summary>
    /// A property bag for scripts: "d.Name" reads and "d.Name = v" writes the value kept under
    /// that name; an unknown name reads as null.
    /// </summary>
    public sealed class DynamicObject
    {
        private readonly Dictionary<string, object> _values = new Dictionary<string, object>();

        public object this[string propertyName]
        {
            get { return _values.TryGetValue(propertyName, out var value) ? value : null; }
            set { _values[propertyName] = value; }
        }
    }
}
