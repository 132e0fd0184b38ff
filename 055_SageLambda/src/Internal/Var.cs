/*
 * Declares an internal class with only an empty constructor and no state or behavior.
 */
using Sage.Lambda;
using Sage.Lambda.Delegates;
using Sage.Lambda.Enumerations;
using System.Linq.Expressions;

namespace Sage.Lambda.Internal
{
    internal class Var
    {
        /// <summary>
        /// Default Constructor
        /// </summary>
        public Var()
        {
            return;
        }
    }
}
