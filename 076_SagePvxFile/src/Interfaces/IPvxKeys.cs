/*
 * Read-only key-definition collection, indexed by position or index name and enumerable.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace Sage.Pvx.File.Interfaces {
    public interface IPvxKeys : IEnumerable<PvxKeyDefinition> {
        PvxKeyDefinition this[int index] { get; }
        PvxKeyDefinition this[String indexName] { get; }

        int Count { get; }
    }
}
