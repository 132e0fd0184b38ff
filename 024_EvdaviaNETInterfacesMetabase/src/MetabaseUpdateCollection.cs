/*
 * Holds updates in insertion order, indexed by Version; adding a second item with the same version
 * throws ArgumentException.
 */
using System.Collections.ObjectModel;
using System.Runtime.InteropServices;

namespace Evdavia.NET.Interfaces.Metabase
{
    [ComVisible(true)]
    public class MetabaseUpdateCollection : KeyedCollection<string, IMetabaseUpdate> 
    { 
        protected override string GetKeyForItem(IMetabaseUpdate item) 
        { 
            // The key is read only when an item is inserted, so a later change to Version leaves
            // the old key indexed.
            return item.Version; 
        } 
    }
}
