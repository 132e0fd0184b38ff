/*
 * Customer resource bound to the client context; both Load and Update throw NotSupportedException,
 * so only the constructor does any work.
 */
using PelvaNia.CE.SLS.Client.Interfaces;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal sealed class SLSCustomer : SLSResource, ISLSCustomer
    {
        //Constructors
        //============
        internal SLSCustomer(SLSClient clientContext)
            : base(clientContext)
        {
        }
        public void Load()
        {
            throw new System.NotSupportedException();
        }
        public void Update()
        {
            throw new System.NotSupportedException();
        }
    }
}
