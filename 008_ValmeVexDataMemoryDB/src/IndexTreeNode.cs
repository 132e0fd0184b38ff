/*
 * One level of an IndexTree. It holds child nodes keyed by the next column's value, plus the row
 * numbers stored when this node ends a path.
 */
using System.Collections.Generic;

namespace ValmeVex.Data.MemoryDB
{
    internal class IndexTreeNode
    {
        private bool _isleaf;
        private Dictionary<string, IndexTreeNode> _nodes = new Dictionary<string, IndexTreeNode>();
        private List<int> _rownumbers = new List<int>();

        public IndexTreeNode(bool isLeaf)
        {
            _isleaf = isLeaf;
        }

        public bool IsLeaf
        {
            get
            {
                return _isleaf;
            }
        }

        /// <summary>
        /// Returns the node's own list, so any change a caller makes alters the index.
        /// </summary>
        public List<int> RowNumbers
        {
            get
            {
                return _rownumbers;
            }
        }

        public void AddRow(int rowNumber)
        {
            _rownumbers.Add(rowNumber);
        }

        public Dictionary<string, IndexTreeNode> Nodes
        {
            get
            {
                return _nodes;
            }
        }
    }
}
