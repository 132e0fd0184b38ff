/*
 * Describes one token: its text, numeric ID, associated Type, and start and end positions.
 */
using System;

namespace Evdavia.UNISQL
{
    public class TokenInfo
    {
        public Type Type { get; set; }

        public string Token { get; set; }
        public int TokenID { get; set; }
        public int StartPos { get; set; }
        public int EndPos { get; set; }
    }
}
