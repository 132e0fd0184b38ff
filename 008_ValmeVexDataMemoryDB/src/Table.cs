using System;
using System.Linq;
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    /// <summary>
    /// Column store: each column is a List&lt;object&gt;, and row i is element i of every column
    /// list. _columns and _columnsbyindex share the same list instances, so a value appended
    /// through one is visible through the other.
    /// </summary>
    internal class Table : ITable, ITableInternals
    {
        private string _name = null;
        private int _rowcount = 0;
        private bool _areColumnsSorted = false;
        private string[] _columnnames = null;

        public delegate void IndexBeforeCreateEventHandler (string tableName, string indexKey);
        public event IndexBeforeCreateEventHandler IndexBeforeCreate;

        public delegate void IndexAfterCreateEventHandler(string tableName, string indexKey);
        public event IndexAfterCreateEventHandler IndexAfterCreate;

        public delegate void IndexAccessedEventHandler(string tableName, string indexKey);
        public event IndexAccessedEventHandler IndexAccessed;


        /// <summary>
        /// Keyed by the "^"-joined, upper-cased column names. For example ["Dept","Sex"] gives
        /// "DEPT^SEX".
        /// </summary>
        private Dictionary<string, IndexTree> _indexes = new Dictionary<string, IndexTree>();
        // The column names each cached index was built on, in its tree order, under the same key.
        private Dictionary<string, string[]> _indexcolumnnames = new Dictionary<string, string[]>();
		private Dictionary<string, DateTime> _timestampedIndexes = new Dictionary<string, DateTime>();
        private Dictionary<string, Dictionary<string, List<int>>> _lookupindexes = new Dictionary<string, Dictionary<string, List<int>>>();

        private List<Type> _columntypes = new List<Type>();

        private Dictionary<string, List<object>> _columns = new Dictionary<string, List<object>>();
        private List<List<object>> _columnsbyindex = new List<List<object>>();

        private Dictionary<string, string> _columnkeylookup = new Dictionary<string, string>();

        /// <summary>
        /// Column names ordered by ascending distinct-value count. It is filled once, on first use,
        /// and rows added later do not change it.
        /// </summary>
        List<string> _smallToLargeColumnCardinality = new List<string>();

        /// <summary>
        /// Maps a "^"-joined filter column list, in the caller's order and case, to positions in
        /// that list reordered by cardinality.
        /// </summary>
        Dictionary<string, int[]> _accessOrderCache = new Dictionary<string, int[]>();

        internal Table(string name) 
        {
            _name = name;
        }

        public string Name { get { return _name; } }
        public string[] ColumnNames { get { return _columnnames; } }
        public Type[] ColumnTypes { get { return _columntypes.ToArray(); } }

        /// <summary>
        /// Position i of columnNames, types and the column lists must line up. Names must be unique
        /// because Dictionary.Add throws on a duplicate key.
        /// </summary>
        public void SetColumns(string[] columnNames, Type[] types)
        {
            _columnnames = columnNames;

            for (int i = 0; i < columnNames.Length; i++)
            {
                List<object> l = new List<object>();

                _columns.Add(columnNames[i], l);
                _columnsbyindex.Add(l);
                _columntypes.Add(types[i]);
            }
        }

        /// <summary>
        /// Resolves a name case-insensitively to the stored column name and memoizes the hit. A
        /// miss returns null and is not cached, so it is searched again on each call.
        /// </summary>
        private string GetColumnKey(string columnName)
        {
            if (columnName == null) return null;
            string key = null;

            // Memoize the case sensitive column name and return it
            if (!_columnkeylookup.TryGetValue(columnName, out key))
            {
                foreach (string col in _columnnames)
                {
                    if (String.Compare(col, columnName, true) == 0)
                    {
                        key = col;
                        _columnkeylookup.Add(columnName, key);
                        break;
                    }
                }
            }

            return key;
        }

        /// <summary>
        /// Values are positional and must follow the order given to SetColumns. The row count grows
        /// by one per call, and every cached index takes the new row.
        /// </summary>
        public void AddRow(object[] columnValues)
        {
            for (int i = 0; i <= columnValues.Length - 1; i++)
            {
                _columnsbyindex[i].Add(columnValues[i]);
            }
            foreach (KeyValuePair<string, IndexTree> ix in _indexes)
            {
                ix.Value.AddEntry(_indexcolumnnames[ix.Key].Select(n => _columns[n][_rowcount] == null ? "" : _columns[n][_rowcount].ToString()).ToArray(), _rowcount);
            }
            _rowcount++;
        }

        public long RowCount { get { return _rowcount; } }

        /// <summary>
        /// Only removes the cached index. The next GetIndex for the same columns rebuilds it from
        /// every row.
        /// </summary>
        public void DropIndex(string indexKey)
        {
            _indexes.Remove(indexKey);
        }

        public IndexTree GetIndexByKey (string indexKey)
        {
            // Throws KeyNotFoundException when no index has been built under this key.
            return _indexes[indexKey]; // This should work
        }

        public IndexTree GetIndex(string[] columnNames)
        {
            return GetIndex(columnNames, true);
        }

        public IndexTree GetIndexIfExists(string[] columnNames)
        {
            return GetIndex(columnNames, false);
        }

        /// <summary>
        /// Counts distinct values per column with object equality, so boxed values compare by
        /// value. The result is cached behind _areColumnsSorted.
        /// </summary>
        private void SortCardinalityOfColumns ()
        {
            // Inspired from https://stackoverflow.com/questions/15198222/iterate-over-a-dictionary-in-order-of-value
            if (!_areColumnsSorted)
            {
                // Sort all column indexes from small to large using cardinality and cache
                Dictionary<string, int> lookUp = new Dictionary<string, int>();

                foreach (KeyValuePair<string, List<object>> kvp in _columns)
                {
                    int cardinality = kvp.Value
                        .Select(i => i)
                        .Distinct()
                        .Count();

                    lookUp.Add(kvp.Key, cardinality);
                }

                // OrderBy is stable, so columns with equal cardinality keep the dictionary's
                // enumeration order.
                IEnumerable<string> smallToLargeColumnCardinality = lookUp.OrderBy(x => x.Value).Select(y => y.Key);
                _smallToLargeColumnCardinality.AddRange(smallToLargeColumnCardinality);

                _areColumnsSorted = true;
            }
        }

        /// <summary>
        /// Returns null for null or empty input, and also when createIfNotExists is false and no
        /// index is cached. Raises IndexAccessed on a hit, and IndexBeforeCreate/IndexAfterCreate
        /// around a build.
        /// </summary>
        private IndexTree GetIndex(string[] columnNames, bool createIfNotExists)
        {
            if (columnNames == null)
                return null;
            if (columnNames.Length == 0)
                return null;

            // The key comes from the caller's order before any reordering, so the cached entry is
            // found under the names as passed.
            string key = string.Join("^", columnNames);
            key = key.ToUpper();

            IndexTree fi = null;
            if (_indexes.TryGetValue(key, out fi))
            {
                if (IndexAccessed != null) IndexAccessed(_name, key);
                return fi;
            }

            SortCardinalityOfColumns();

            // Reorders the names from fewest to most distinct values. The join matches names
            // exactly, so a name that differs in case from its column is dropped.
            columnNames =
                (from s in _smallToLargeColumnCardinality
                 join c in columnNames on s equals c
                 select c).ToArray();

            // The key was not recomputed after the reorder, so this second lookup uses the same
            // key as the first.
            if (_indexes.TryGetValue(key, out fi))  // Check again after sorting the variable length columns
            {
                if (IndexAccessed != null) IndexAccessed(_name, key);
                return fi;
            }

            // Abort path
            if (!createIfNotExists)
                return null;

            List<List<object>> cols = new List<List<object>>();
            List<string> vals = new List<string>();

            // Create pre-event
            if (IndexBeforeCreate != null) IndexBeforeCreate(_name, key);

            // Tree depth equals the number of columns in the reordered list.
            fi = new IndexTree(columnNames.Length);

            foreach (string n in columnNames)
            {
                cols.Add(_columns[n]);
            }

            // Scans every row once. Building costs rows × columns.
            for (int i = 0; i <= _rowcount - 1; i++)
            {
                vals.Clear();
                foreach (List<object> l in cols)
                {
                    // Null is stored as "", so a null cell and an empty-string cell land on the
                    // same index path.
                    vals.Add(l[i] == null ? "" : l[i].ToString());
                }

                fi.AddEntry(vals.ToArray(), i);
            }

            // Added after the build completes, so a cached index always covers every row present
            // at build time.
            _indexes.Add(key, fi);
            _indexcolumnnames[key] = columnNames;

            // Create post-event
            if (IndexAfterCreate != null) IndexAfterCreate(_name, key);

            return fi;
        }

        /// <summary>
        /// Returns positions into the caller's array, ordered by column cardinality. For example,
        /// with ["Sex","Dept"] where Dept has fewer distinct values, the result is [1,0]. Returns
        /// null for null input.
        /// </summary>
        public int[] GetColumnArrayIndexesOrderedByColumnCardinality (string[] columnNames)
        {
            if (columnNames == null)
                return null;

            SortCardinalityOfColumns();

            int[] cardinallyOrderedArray =
                (from s in _smallToLargeColumnCardinality
                 join c in Enumerable.Range(0, columnNames.Length).Select(idx => new { columnIndex = idx, columnName = columnNames[idx] }) on s equals c.columnName
                 select c.columnIndex).ToArray();

            return cardinallyOrderedArray;
        }

        public object GetColumnValueAt(string columnName, int rowNumber)
        {
            // The column name is matched case-insensitively. An unknown name gives a null key, and
            // the dictionary throws on a null key.
            return _columns[GetColumnKey(columnName)][rowNumber];
        }

        public double SUM(string columnName, string[] filterColumns, object[][] filterColumnValues)
        {
            return SUM(columnName, filterColumns, filterColumnValues, null);
        }

        /// <summary>
        /// Sums the column over rows matching every filter, where each filter is an IN list. The
        /// column name is looked up with exact case.
        /// </summary>
        public double SUM(string columnName, string[] filterColumns, object[][] filterColumnValues, int[] additionalRowNumbersToFilter)
        {
            double s = 0.0;
            IndexTree idx = null;
            List<object> c = null;
            List<int> rowNumbers = null;
            List<int> filteredRowNumbers = new List<int>();

            c = _columns[columnName];

            // With no filter columns, every row (optionally narrowed by the extra row numbers) is summed.
            if (filterColumns.Length == 0)
            {
                foreach (int rn in FilterAndGetRowNumbersList(filterColumns, filterColumnValues, additionalRowNumbersToFilter))
                {
                    s = s + Convert.ToDouble(c[rn]);
                }
                return s;
            }

            // Note: The code below dynamically creates a set of nested for loops for n loops. 
            // The nested for loops have the effect of finding the cartesian 
            // product of multiple lists of the column values in the predicate.
            // Eveltually the it represents the "IN" clause rather than a single value
            // and all possible combinations.
            // The 'finally' loop also has a special use. It retrieves the rows 
            // for the final predicate combination.

            List<string> cfilter = new List<string>();

            // Do we need to reorder the filtres for more speed?
            int[] colindexes = null;
            List<string> orderedFilterColumns = new List<string>();
            List<object[]> orderedFilterColumnValues = new List<object[]>();
            // The cache key is the caller's column order. Two orderings of the same columns get
            // separate entries.
            if (!_accessOrderCache.TryGetValue(string.Join("^", filterColumns), out colindexes))
            {
                colindexes = GetColumnArrayIndexesOrderedByColumnCardinality(filterColumns);
                _accessOrderCache.Add(string.Join("^", filterColumns), colindexes);
            }
            // Keeps values paired with their column while reordering, so filterColumnValues[i]
            // still belongs to filterColumns[i].
            for (int i = 0; i < colindexes.Length; i++)
            {
                int idx1 = colindexes[i];
                orderedFilterColumns.Add(filterColumns[idx1]);
                orderedFilterColumnValues.Add(filterColumnValues[idx1]);
            }
            filterColumns = orderedFilterColumns.ToArray();
            filterColumnValues = orderedFilterColumnValues.ToArray();

            idx = GetIndex(filterColumns);

            // Hold the index in memory while data is read
            idx.Protected = true;

            List<int[]> ibounds = new List<int[]>();
            for (int i = 0; i < filterColumnValues.Length; i++)
            {
                // Each entry is {count of values, current position} for one filter column, acting
                // as an odometer digit.
                ibounds.Add(new int[] { filterColumnValues[i].Length, 0 });
            }

            bool isArrayUnwinding = false;
            while (isArrayUnwinding == false)
            {
                // Execute the 'counter' loop
                for (int i = 0; i < ibounds[ibounds.Count - 1][0]; i++)
                {
                    cfilter.Clear();
                    for (int j = 0; j < ibounds.Count - 1; j++)
                    {
                        // Counter passed after the last item in array, then 0 (which is what the app wants to query for).
                        // But counter failed probably cause app (dept) has only 1 value and
                        // passing [1] will exceed the size limit of the array.
                        if (filterColumnValues[j].Length == 0)
                            cfilter.Add(null);
                        else
                            cfilter.Add(filterColumnValues[j][ibounds[j][1]].ToString());
                    }

                    // Set IN clause here
                    cfilter.Add(filterColumnValues[filterColumnValues.Length - 1][i].ToString());

                    rowNumbers = idx.Find(cfilter);

                    filteredRowNumbers.AddRange(rowNumbers);
                }

                // With a single filter column, the inner loop already covered every value.
                if (ibounds.Count == 1)
                {
                    // Break after unwinding and hitting the end of the recursive loop
                    break;
                }

                // Advances the odometer from the rightmost outer digit leftward. A digit that
                // passes its count carries into the one before it. The loop ends when the first
                // digit passes its count.
                for (int j = ibounds.Count - 2; j >= 0; j--)
                {
                    // Increment the counter loop [predecessor]
                    ibounds[j][1]++;
                    // Reset the 'counter' loop counter
                    if (ibounds[j + 1][1] >= ibounds[j + 1][0])
                    {
                        ibounds[j + 1][1] = 0;
                    }
                    // 'predecessor' loop counter has exceed ceiling
                    if (ibounds[j][1] >= ibounds[j][0])
                    {
                        // The end of the recursive loop was hit, trigger break from the while loop
                        if (j == 0)
                        {
                            isArrayUnwinding = true;
                            // Complete unwinding the loop recursion
                            break;
                        }

                        // Propogate the ceiling
                        continue;
                    }
                    else
                    {
                        // Reset the 'counter' loop counter
                        ibounds[j + 1][1] = 0;
                        // Recusion attempt to process next nesting
                        break;
                    }
                }
            }

            // The intersection returns rows in ascending order and collapses duplicate row
            // numbers.
            if (additionalRowNumbersToFilter != null)
            {
                System.Collections.BitArray ba = GetCommonRowNumbersBitMap(filteredRowNumbers.ToArray(), additionalRowNumbersToFilter);

                List<int> outFilteredRowNumbers = new List<int>();
                for (int i = 0; i < _rowcount; i++)
                {
                    if (ba.Get((int)i)) outFilteredRowNumbers.Add(i);
                }
                filteredRowNumbers = outFilteredRowNumbers;
            }

            foreach (int rn in filteredRowNumbers)
            {
                // Each cell is converted to double, so boxed int or decimal values are accepted.
                s = s + Convert.ToDouble(c[rn]);
            }

            // Release the index out of memory
            idx.Protected = false;

            return s;
        }

        // https://stackoverflow.com/questions/11828634/comparing-two-lists-to-obtain-the-common-elements
        private System.Collections.BitArray GetCommonRowNumbersBitMap(IEnumerable<int> LHS, IEnumerable<int> RHS)
        {
            System.Collections.BitArray lhs = new System.Collections.BitArray(_rowcount);
            foreach (int x in LHS)
            {
                lhs.Set(x, true);
            }

            System.Collections.BitArray rhs = new System.Collections.BitArray(_rowcount);
            foreach (int x in RHS)
            {
                rhs.Set(x, true);
            }

            return lhs.And(rhs);
        }

        public ITableSumQuery SUM (string measureName)
        {
            return new TableSumQuery(this, measureName);
        }

        /// <summary>
        /// Returns one list per requested column, holding every row in row order.
        /// </summary>
        public List<List<Object>> GetColumnsValueList(string[] columnNamesToReturnValues)
        {
            List<List<object>> dataout = new List<List<object>>();
            List<List<object>> cols = new List<List<object>>();

            foreach (string name in columnNamesToReturnValues)
            {
                cols.Add(_columns[name]);
                dataout.Add(new List<object>());
            }

            for (int i = 0; i < _rowcount; i++)
            {
                for (int j = 0; j < columnNamesToReturnValues.Length; j++)
                {
                    dataout[j].Add(cols[j][i]);
                }
            }

            return dataout;
        }

        public List<List<object>> FilterAndGetColumnsValueList(string[] filterColumnNames, object[][] filterColumnValues, string[] columnNamesToReturnValues)
        {
            return FilterAndGetColumnsValueList(filterColumnNames, filterColumnValues, columnNamesToReturnValues, null);
        }

        /// <summary>
        /// Output is column-major: dataout[j][k] is column j for the k-th matching row, in the
        /// order the row numbers came back.
        /// </summary>
        public List<List<object>> FilterAndGetColumnsValueList(string[] filterColumnNames, object[][] filterColumnValues, string[] columnNamesToReturnValues, int[] additionalRowNumbersToFilter)
        {
            List<int> rownbrs = FilterAndGetRowNumbersList(filterColumnNames, filterColumnValues, additionalRowNumbersToFilter);

            List<List<object>> dataout = new List<List<object>>();
            List<List<object>> cols = new List<List<object>>();

            foreach (string name in columnNamesToReturnValues)
            {
                cols.Add(_columns[name]);
                dataout.Add(new List<object>());
            }

            foreach (int i in rownbrs)
            {
                for (int j = 0; j < columnNamesToReturnValues.Length; j++)
                {
                    dataout[j].Add(cols[j][i]);
                }
            }

            return dataout;
        }

        public List<int> FilterAndGetRowNumbersList(string[] filterColumnNames, object[][] filterColumnValues)
        {
            return FilterAndGetRowNumbersList(filterColumnNames, filterColumnValues, null);
        }

        /// <summary>
        /// Null or empty filters select every row. Otherwise each filter is an IN list, and a row
        /// must match one value from every list.
        /// </summary>
        public List<int> FilterAndGetRowNumbersList(string[] filterColumnNames, object[][] filterColumnValues, int[] additionalRowNumbersToFilter)
        {
            IndexTree idx = null;

            List<List<string>> cbase = new List<List<string>>();
            List<List<string>> newcbase = new List<List<string>>();
            List<List<object>> cols = new List<List<object>>();

            List<int> rowNumbers = new List<int>();

            if (filterColumnNames == null || 
                filterColumnValues == null || 
                filterColumnNames.Length == 0 ||
                filterColumnValues.Length == 0) // Ensures no access violation below
            {
                // Include all rows and no iteration
                rowNumbers = Enumerable.Range(0, (int)_rowcount).ToList();
            }
            else
            {
                //  Note: The code below dynamically creates a set of nested for loops for n loops. 
                // The nested for loops have the effect of finding the cartesian product of multiple lists of the projected column values. 
                // This gives an exhaustive set of all combinations for the provided row. I'm using it to dynamically set the "IN" clause 
                // of a multi-field SQL query. For instance, say I have a SQL  statement which contains
                // "... WHERE ((DEPT = 'FINANCIAL') OR (DEPT = 'SALES')) AND ((SEX = 'MALE') AND (STATUS = 'ACTIVE') ...

                idx = GetIndex(filterColumnNames);

                // Seeds the product with one empty combination, so the first list multiplies into
                // single-value combinations. An empty value list leaves no combinations and
                // therefore no rows.
                cbase.Add(new List<string>());

                int[] colindexes = GetColumnArrayIndexesOrderedByColumnCardinality(filterColumnNames);
                List<string> orderedFilterColumns = new List<string>();
                List<object[]> orderedFilterColumnValues = new List<object[]>();
                for (int i = 0; i < colindexes.Length; i++)
                {
                    int idx1 = colindexes[i];

                    orderedFilterColumns.Add(filterColumnNames[idx1]);
                    orderedFilterColumnValues.Add(filterColumnValues[idx1]); 
                }
                filterColumnNames = orderedFilterColumns.ToArray();
                filterColumnValues = orderedFilterColumnValues.ToArray();

                // For each list of field predicate values, increment the row values to get the cartesian product (the nested loop)
                // ie filterColumnValues is a list of all possible value combinations for every field column 
                foreach (object[] rowvallist in filterColumnValues)
                {
                    newcbase.Clear();

                    // All column values
                    foreach (string c in rowvallist.Select(v => v == null ? null : v.ToString()))
                    {
                        // All different combinations so far                 
                        foreach (List<string> l in cbase)
                        {
                            List<string> lcopy = l.ToList();
                            lcopy.Add(c); // '{d, s}{d, s}{m, s}{m, s}{f, s}{f, s}' order that the fields will cartesian iterate
                            newcbase.Add(lcopy);
                        }
                    }
                    
                    cbase.Clear();
                    cbase.AddRange(newcbase); // Next iteration intermediates
                }

                // Example: {FINANCIAL,SALES} × {MALE} × {ACTIVE} gives 2 combinations, so there
                // are 2 index lookups.
                for (int j = 0; j <= cbase.Count - 1; j++)
                {
                    foreach (int rn in idx.Find(cbase[j]))
                    {
                        rowNumbers.Add(rn);
                    }
                }
            }

            // The intersection is skipped when nothing matched, so an empty result stays empty.
            if (rowNumbers != null && rowNumbers.Count > 0 && additionalRowNumbersToFilter != null)
            {
                System.Collections.BitArray ba = GetCommonRowNumbersBitMap(rowNumbers.ToArray(), additionalRowNumbersToFilter);

                List<int> filteredRowNumbers = new List<int>();
                for (int i = 0; i < _rowcount; i++)
                {
                    if (ba.Get((int)i)) filteredRowNumbers.Add(i);
                }
                rowNumbers = filteredRowNumbers;
            }

            return rowNumbers;
        }
    }
}
