/*
 * Observable list of Item entries that sends add, remove and reset notifications to bindings.
 */
using System.Collections.ObjectModel;

namespace Expression.Blend.SampleData.FileFormats
{
    public class ItemCollection : ObservableCollection<Item>
    {
        public ItemCollection()
        {
        }
     }
}
