/*
 * Pairs base64 ciphertext with the salt from which its key and IV are derived.
 */
namespace Sage.PaymentCenter.OAuth
{
    internal class EncryptedReponse
    {
        public string Value { get; set; }
        public string Salt { get; set; }
    }
}
