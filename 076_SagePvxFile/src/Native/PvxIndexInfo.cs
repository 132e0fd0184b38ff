/*
 * Describes one index as built by DescribeIndexes: its name, number, key size, segments, and the
 * offset where its last segment starts.
 */
using System.Collections.Generic;

namespace Sage.Pvx.File.Native
{
    public class PvxIndexInfo
    {
        public PvxIndexInfo()
        {
            Segments = new List<PvxSegmentInfo>();
        }

        public string Name { get; set; }
        public int IndexNumber { get; set; }
        public int LastSegmentOffset { get; set; }
        public int KeySize { get; set; }
        public IList<PvxSegmentInfo> Segments { get; private set; }
    }
}
