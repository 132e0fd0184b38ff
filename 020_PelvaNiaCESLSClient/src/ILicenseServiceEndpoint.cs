/*
 * Contract with three boolean checks: client authorization, SSL certificate validity and signing
 * certificate validity.
 */
namespace PelvaNia.CE.SLS.Client
{
    public interface ILicenseServiceEndpoint
    {
        bool VerifyClientAuthorization();

        bool ValidateSSLCertificate();

        bool ValidateSigningCertificate();
    }
}
