using System;
using System.Collections.Generic;

namespace PelvaNia.AT_AU.Util
{
    // Collection of objects to store inside web doc Application storage
    //
    // tempdataitems are items to hold the time consuming stuff via a cache within the application storage 
    //
    [Serializable]
    public class StorageWrapper
    {
        public List<ProductStorage> tempdataitems;
        public int tsUpdateDuration { set; get; }
        public DateTime dtmLastUpdate { set; get; }

        public StorageWrapper()
        {
        }
    }
}
