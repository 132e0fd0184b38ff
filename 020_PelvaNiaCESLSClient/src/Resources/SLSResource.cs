/*
 * Base of the client's resource classes; it holds the SLSClient context that subclasses use for
 * settings, logging, session, the service proxy and retries. It also maps failures to SLSException
 * subtypes by their message text.
 */
using System;
using PelvaNia.CE.SLS.Client.Exceptions;

namespace PelvaNia.CE.SLS.Client.Resources
{
    internal abstract class SLSResource
    {
        //Constructors
        //============
        internal SLSResource(SLSClient clientContext)
        {
            // Every subclass reaches the shared client state through this reference; nothing here
            // checks it for null.
            this.ClientContext = clientContext;
        }


        //Properties
        //==========
        protected SLSClient ClientContext { get; set; }


        //Methods
        //=======
        protected SLSException TranslateSoapException(Exception ex)
        {
            // The first rule whose text occurs in ex.Message wins, using case-sensitive substring
            // checks, so rule order matters. For example, "Fault: Unknown session ID" yields
            // UnknownSessionIDMessageException (501). A message that matches nothing becomes
            // GeneralException("Unknown exception") with ex as its inner exception. The method
            // returns the exception rather than throwing it, so callers write "throw
            // TranslateSoapException(ex)".
            if (ex.Message.Contains("Unknown source ID"))
                return new UnknownSourceIDException(ex.Message, ex);
            else if (ex.Message.Contains("Unknown source version"))
                return new UnknownSourceVersionException(ex.Message, ex);
            else if (ex.Message.Contains("Verification Mismatch"))
                return new VerificationMismatchException(ex.Message, ex);
            else if (ex.Message.Contains("Invalid parameters"))
                return new InvalidParametersException(ex.Message, ex);
            else if (ex.Message.Contains("Client Request certificate is invalid"))
                return new ClientCertificateException(ex.Message, ex);
            else if (ex.Message.Contains("Customer account locked"))
                return new CustomerAccountLockedException(ex.Message, ex);
            else if (ex.Message.Contains("Unknown session ID"))
                return new UnknownSessionIDMessageException(ex.Message, ex);
            else if (ex.Message.Contains("Service Unavailable") || ex.Message.Contains("Service unavailable"))
                return new MaintenanceFaultException(ex.Message, ex);
            else if (ex.Message.Contains("400: Bad Request"))
                return new GeneralException("The requested operation could not be completed. " + ex.Message, ex);
            else if (ex.Message.Contains("Could not create SSL/TLS secure channel"))
                return new CommunicationProtocolException(ex.Message, ex);
            else if (ex.Message.Contains("General fault"))
                return new GeneralException(ex.Message, ex);
            else
                return new GeneralException("Unknown exception", ex);
        }
    }
}
