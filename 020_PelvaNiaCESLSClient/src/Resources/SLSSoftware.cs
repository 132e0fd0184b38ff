/*
 * Software resource bound to the client context; Load and Register both throw
 * NotSupportedException, so only the constructor does any work.
 */
using PelvaNia.CE.SLS.Client.Interfaces;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal sealed class SLSSoftware : SLSResource, ISLSSoftware
    {
        //Constructors
        //============
        internal SLSSoftware(SLSClient clientContext)
            : base(clientContext)
        {
        }

        public void Load()
        {
            throw new System.NotSupportedException();
        }
        public void Register()
        {
            throw new System.NotSupportedException();
        }
    }
}
