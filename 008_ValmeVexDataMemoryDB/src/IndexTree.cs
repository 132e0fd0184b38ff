/*
 * Multi-column index held as nested dictionaries, one level per indexed column. Row numbers are
 * stored on the node reached by the last column's value. Keys are upper-cased, so matching ignores
 * case, and null or empty values share one sentinel key. Protected is a plain flag the tree itself
 * never reads.
 */
using System;
using System.Collections.Generic;


namespace ValmeVex.Data.MemoryDB
{
    internal class IndexTree
    {
        private Dictionary<string, IndexTreeNode> _nodes = new Dictionary<string, IndexTreeNode>();

        public IndexTree(int numberOfColumns)
        {
            _numberOfColumns = numberOfColumns;
            _protected = false;
        }

        private string GetKey(string value)
        {
            if (String.IsNullOrEmpty(value))
            {
                return "&*%NULL%*&";
            }
            
            return value.ToUpper();
        }

        /// <summary>
        /// Walks one level per column and creates missing nodes. Example with two columns and
        /// values "a" and null: the keys are "A" and then the sentinel, and rowNumber is appended
        /// to the second-level node. A repeated combination appends to the same list.
        /// </summary>
        public void AddEntry(string[] columnValues, int rowNumber)
        {
            Dictionary<string, IndexTreeNode> current = _nodes;
            IndexTreeNode node = null;
            string key = null;
            for (int i = 0; i <= _numberOfColumns-1; i++)
            {
                key = GetKey(columnValues[i]);
                if (!current.TryGetValue(key, out node))
                {
                    node = new IndexTreeNode(i == (_numberOfColumns - 1));
                    current.Add(key, node);
                }

                current = node.Nodes;
            }
            node.AddRow(rowNumber);
        }

        /// <summary>
        /// Returns a new empty list as soon as a value has no node. On a full match it returns the
        /// leaf node's own list, not a copy.
        /// </summary>
        public List<int> Find(List<string> columnValues)
        {
            List<int> rowNumbers = new List<int>();
            Dictionary<string, IndexTreeNode> current = _nodes;
            IndexTreeNode node = null;
            string key = null;
            for (int i = 0; i <= _numberOfColumns - 1; i++)
            {
                key = GetKey(columnValues[i]);
                if (!current.TryGetValue(key, out node))
                {
                    return rowNumbers;
                }
                current = node.Nodes;
            }

            rowNumbers = node.RowNumbers;
            return rowNumbers;
        }

		private int _numberOfColumns;
        private bool _protected;
        public bool Protected
        {
            get
            {
                return _protected;
            }
            set
            {
                _protected = value;
            }
        }
    }
}
