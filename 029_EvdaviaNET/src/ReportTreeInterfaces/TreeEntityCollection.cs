using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;

namespace Evdavia.NET.ReportTreeInterfaces
{
    /// This is the TreeEntityCollection class that holds the Reporting Tree Entity objects  in a tree like structure.
    [Serializable]
    public class EntityCollection : KeyedCollection<string, IEntityObject>
    {
        /// <summary>
        /// The key of each item is its ID, so two items with the same ID cannot both be held and
        /// lookups by ID reach the item directly.
        /// </summary>
        protected override string GetKeyForItem(IEntityObject item)
        {
            return (item.ID);
        }
    }

    // A TreeEntityCollection is a EntityCollection which makes its items
    // available by lookup in a Dictionary.
    [Serializable]
    public class TreeEntityCollection : EntityCollection
    {
    }
}
