using SQL_Planner.Interfaces;
using System;

namespace Evdavia.UNISQL
{
    public class Token
    {
        public int TokenID { get; set; }
        public Type Type { get; set; }

        /// <summary>
        /// Looks up Type.FullName, with namespace; returns null if nothing matches or it isn't an
        /// ISQLEater.
        /// </summary>
        public ISQLEater GetNew()
        {
            return Type.Assembly.CreateInstance(Type.FullName) as ISQLEater;
        }
    }
}
