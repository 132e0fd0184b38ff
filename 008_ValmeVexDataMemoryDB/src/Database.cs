/*
 * Holds named in-memory tables and watches memory while their indexes are built. AddTable wires
 * each new table to three handlers. Before an index is built, memory above the reclaim threshold
 * triggers dropping least recently used unprotected indexes. After it is built, memory above the
 * max threshold raises AboveThresholdWarning, and the index joins the usage-order dictionary. Each
 * index access moves that index to the back of the order. The dictionary's insertion order serves
 * as the usage order, oldest first. SELECT starts a fresh fluent query over these tables.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    public class Database : IDatabase
    {
        /// <summary>
        /// Source of the percentage of allowed RAM in use, read on every threshold check.
        /// </summary>
        private IMemoryInfo _mem;
        public delegate void AboveThresholdWarningEventHandler();
        public event AboveThresholdWarningEventHandler AboveThresholdWarning;

        public Database(Diagnostics.IMemoryInfo memoryInfo)
        {
            _mem = memoryInfo;
            // Stores 0 under the AppDomain data key "DroppedIndex"; it becomes 1 once an index is
            // dropped, readable through AppDomain.GetData. The key is AppDomain-wide, so
            // constructing another Database resets it to 0.
            System.AppDomain.CurrentDomain.SetData("DroppedIndex", 0);
        }
        
        public long GetMemInfo()
        {
            return _mem.GetPercentageOfMaxRamUsed();
        }

        #region Dirty Memory Stuff
        /// <summary>
        /// Original-case names in the order added, as returned by TableNames. _tables is keyed by
        /// the upper-cased name so lookups ignore case.
        /// </summary>
        List<string> _tablenames = new List<string>();
        Dictionary<string, ITable> _tables = new Dictionary<string, ITable>();
        // When a memory reclaim event happens we will reclaim down to this percentage
        long MEMORYRECLAIM_THRESHOLD_PERCENTAGE = 50;
        /// <summary>
        /// Percentage above which AboveThresholdWarning fires after an index is built. The
        /// comparison is &gt;, so exactly 70 does not fire.
        /// </summary>
        long MAXMEMORY_THRESHOLD_PERCENTAGE = 70;
        private readonly string _instanceId = Guid.NewGuid().ToString();
        // Key = "TabelName<--->IndexKey", Value = new KeyValue(TableName,IndexKey)
        private Dictionary<string, KeyValuePair<string, string>> _indexusageorderqueue = new Dictionary<string, KeyValuePair<string, string>>();

        #endregion



        /// <summary>
        /// A name matching an existing one, ignoring case, makes Dictionary.Add throw. This happens
        /// only after the table is built and its handlers attached, and _tablenames is then left
        /// unchanged.
        /// </summary>
        public ITable AddTable(string tableName, string[] columnNames, Type[] columnTypes)
        {
            ITable t = new Table(tableName);

            // Setup 'event ties' for cross cutting concerns
            (t as Table).IndexBeforeCreate += new Table.IndexBeforeCreateEventHandler(Database_IndexBeforeCreate);
            (t as Table).IndexAfterCreate += new Table.IndexAfterCreateEventHandler(Database_IndexAfterCreate);
            (t as Table).IndexAccessed += new Table.IndexAccessedEventHandler(Database_IndexAccessed);

            t.SetColumns(columnNames, columnTypes);
            _tables.Add(tableName.ToUpper(), t);
            _tablenames.Add(tableName);
            return t;
        }

        public string InstanceId
        {
            get
            {
                return _instanceId;
            }
        }

        #region Dirty Memory Code
        void Database_IndexBeforeCreate(string tableName, string indexKey)
        {
            if (IsMemoryAboveThreshold())
            {
                TryReleaseSomeMemoryByDroppingLRUIndexes();
            }
        }

        void Database_IndexAfterCreate(string tableName, string indexKey)
        {
            if (IsMemoryAboveMaxThreshold() && AboveThresholdWarning != null)
                AboveThresholdWarning();

            AddIndexToQueue(tableName, indexKey);
        }

        string GetUsageOrderQueueKey(string tableName, string indexKey)
        {
            return tableName + "<--->" + indexKey;
        }

        void AddIndexToQueue(string tableName, string indexKey)
        {
            string key = GetUsageOrderQueueKey(tableName, indexKey);        
            // Adding the same table and index key twice throws, because Dictionary.Add rejects
            // duplicate keys. New entries go to the end of the usage order.
            _indexusageorderqueue.Add(key, new KeyValuePair<string, string>(tableName, indexKey));
        }

        bool IsQueueEmpty()
        {            
            return (_indexusageorderqueue.Count == 0);
        }

        // Checks whether the memory currently in use is above the reclaim threshold
        bool IsMemoryAboveThreshold()
        {
            return _mem.GetPercentageOfMaxRamUsed() > MEMORYRECLAIM_THRESHOLD_PERCENTAGE;
        }

        bool IsMemoryAboveMaxThreshold()
        {
            return _mem.GetPercentageOfMaxRamUsed() > MAXMEMORY_THRESHOLD_PERCENTAGE;
        }

        // Drop indexes from least used to most used, don't drop protected indexes
        void TryReleaseSomeMemoryByDroppingLRUIndexes()
        {
            bool droppedAnIndex = true;
            // Each pass drops at most one index, then rechecks memory. Example: order A, B
            // (protected), C at 60% with the threshold at 50. Pass one drops A; if still above,
            // pass two skips B and drops C; pass three drops nothing, so droppedAnIndex stays
            // false and the loop ends.
            while ((!IsQueueEmpty() && IsMemoryAboveThreshold()) && droppedAnIndex)
            {
                droppedAnIndex = false;
                foreach (string s in _indexusageorderqueue.Keys)
                {
                    KeyValuePair<string, string> p = _indexusageorderqueue[s];
                    string tName = p.Key;
                    string indexKey = p.Value;
                    // GetTable throws if the table named in the entry is not registered.
                    ITableInternals t = (ITableInternals)GetTable(tName);
                    if (!t.GetIndexByKey(indexKey).Protected)
                    {
                        t.DropIndex(indexKey);
                        // The foreach must not advance over the changed dictionary, which would
                        // throw, so the loop breaks right after removal.
                        _indexusageorderqueue.Remove(s);
                        // Copying compacts the entries, so the index added next cannot reuse the
                        // freed slot at the front of the order.
                        _indexusageorderqueue = new Dictionary<string, KeyValuePair<string, string>>(_indexusageorderqueue);
                        droppedAnIndex = true;
                        AppDomain.CurrentDomain.SetData("DroppedIndex", 1);
                        break;
                    }
                }

            }
            // Clean up the memory
            GC.Collect();
        }

        void Database_IndexAccessed(string tableName, string indexKey)
        {
            MoveIndexToBackOfUsageOrderQueue(tableName, indexKey);
        }

        void MoveIndexToBackOfUsageOrderQueue(string tableName, string indexKey)
        {
            string key = GetUsageOrderQueueKey(tableName, indexKey);
            // Throws KeyNotFoundException if the index is not in the usage order.
            KeyValuePair<string, string> kvp = _indexusageorderqueue[key];
            _indexusageorderqueue.Remove(key);
            // Copying compacts the entries, so the next Add cannot reuse the freed slot.
            _indexusageorderqueue = new Dictionary<string, KeyValuePair<string, string>>(_indexusageorderqueue);
            // Re-adding puts the entry last, making it the most recently used and the last
            // candidate for dropping.
            _indexusageorderqueue.Add(key, kvp);
        }
        
        #endregion

        /// <summary>
        /// Lookup ignores case by upper-casing the name. An unknown name throws with the list of
        /// upper-cased registered keys.
        /// </summary>
        public ITable GetTable(string tableName)
        {
            if (String.IsNullOrEmpty(tableName))
            {
                throw new Exception("Table name can't be blank");
            }
            string key = tableName.ToUpper();
            if (!_tables.ContainsKey(key))
                throw new Exception("Table [" + tableName + "] doesn't exist\r\n Tables: " + String.Join(",", _tables.Select(t => t.Key).ToArray()));
            return _tables[key];
        }

        
        /// <summary>
        /// Each read returns a new SELECT builder bound to this database, so separate queries do
        /// not share state.
        /// </summary>
        public ISELECT SELECT
        {
            get
            {
                return new SELECT(this);
            }
        }

        /// <summary>
        /// Returns the live list, so callers see later additions and can change it.
        /// </summary>
        public List<string> TableNames()
        {
            return _tablenames;
        }

		/// <summary>
		/// No range check: the value is compared, as given, with the memory percentage on every
		/// index build.
		/// </summary>
		public void SetMemoryReclaimThreshold(long percentage)
		{
			this.MEMORYRECLAIM_THRESHOLD_PERCENTAGE = percentage;
		}

        public void SetMaxMemoryReclaimThreshold(long percentage)
        {
            this.MAXMEMORY_THRESHOLD_PERCENTAGE = percentage;
        }
    }
}
