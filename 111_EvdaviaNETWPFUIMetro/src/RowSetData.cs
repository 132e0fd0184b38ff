/*
 * Holds two change-notifying collections for binding, both created empty so they start non-null,
 * plus an event-args type that passes a RowSet to handlers.
 */
using System;
using System.Collections.ObjectModel;
using Evdavia.XLBI;

namespace Evdavia.NET.WPFUI.Metro
{
    public class RowSetData
    {
        public ObservableCollection<RowSetItem> RowSetItems { get; set; }
        public ObservableCollection<TypeItem> TypeList { get; set; }

        public RowSetData()
        {
            RowSetItems = new ObservableCollection<RowSetItem>();
            TypeList = new ObservableCollection<TypeItem>();
        }

    }

    public class RowSetEventArgs : EventArgs
    {
        public RowSet RowSet { get; private set; }
        public RowSetEventArgs(RowSet rowset)
        {
            RowSet = rowset;
        }
    }
}
