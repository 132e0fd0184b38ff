/*
 * Token pairs an ID with an ISQLEater type and creates fresh instances of it. TokenInfo records a
 * found token's text, type, ID and start and end positions.
 */
using System;
using SQL_Planner.Interfaces;

namespace Evdavia.UNISQL
{
    public class Token
    {
        public int TokenID { get; set; }
        public System.Type Type { get; set; }

        public ISQLEater GetNew()
        {
            // Reflection needs a public parameterless constructor. The `as` cast returns null when
            // the type does not implement ISQLEater.
            return Type.Assembly.CreateInstance(Type.FullName) as ISQLEater;
        }
    }

    public class TokenInfo
    {
        public Type Type { get; set; }
        public string Token { get; set; }
        public int TokenID { get; set; }
        public int StartPos { get; set; }
        public int EndPos { get; set; }
    }
}
