/*
 * One table key: name, ordinal, size, member columns, and a key string built from values.
 */
using System.Collections.Generic;
using System.Data;

namespace Sage.Pvx.File.Interfaces {
    public interface IPvxKeyDefinition {
        string Name { get; }
        int Count { get; }
        int Ordinal { get; }
        int Size { get; }
        IList<DataColumn> Columns { get; }
        string Value { get; }

        string GetKeyFromValues(object[] values);
    }
}
