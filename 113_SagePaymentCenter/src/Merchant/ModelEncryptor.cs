/*
 * Turns a model into an ampersand-joined query of key=value pairs whose values are RSA-encrypted.
 * ModelFieldAttribute gives each property its short key and required flag. Encode reflects over
 * the public properties, demands exactly one such attribute on each, rejects empty required values
 * and skips empty optional ones. One nonce is made per Encode call and appended to every value.
 * EncryptValue then encrypts the value with the key loaded from the constructor's XML string and
 * base64- and URL-encodes the ciphertext.
 */
using System;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using System.Web;

namespace Sage.PaymentCenter.Merchant
{
    [AttributeUsage(AttributeTargets.Property)]
    public class ModelFieldAttribute : Attribute
    {
        public ModelFieldAttribute()
        {
            Key = string.Empty;
        }
        public string Key { get; set; }
        public bool Required { get; set; }
    }

    public class ModelEncryptor
    {
        private readonly string _rsaXmlString;

        private string EncodeKeyValue(string key, string value, string nonce)
        {
            if (string.IsNullOrEmpty(key)) throw new ArgumentNullException("key");
            return string.Format("{0}={1}", key, EncryptValue(value, nonce));
        }

        private string EncryptValue(string value, string nonce)
        {
            if (string.IsNullOrEmpty(nonce)) throw new ArgumentNullException("nonce");
            if (string.IsNullOrEmpty(value)) throw new ArgumentNullException("value");

            // The 2048 size is replaced by whatever key FromXmlString imports. Padding is PKCS#1
            // v1.5 (fOAEP false), so a 2048-bit key takes at most 245 bytes. The UTF-16 text
            // spends 66 of them on the '|' and the 32-character nonce, which leaves room for about
            // 89 value characters before Encrypt throws.
            using (var rsa = new RSACryptoServiceProvider(2048))
            {
                rsa.FromXmlString(_rsaXmlString);
                var toEncrypt = Encoding.Unicode.GetBytes(string.Format("{0}|{1}", value, nonce));
                var encrypted = rsa.Encrypt(toEncrypt, false);
                var encoded = Convert.ToBase64String(encrypted);
                return HttpUtility.UrlEncode(encoded);
            }
        }

        public ModelEncryptor(string rsaXmlString)
        {
            if (string.IsNullOrEmpty(rsaXmlString)) throw new ArgumentNullException("rsaXmlString");
            _rsaXmlString = rsaXmlString;
        }

        public string Encode<T>(T model)
        {
            // Also rejects a value-type model equal to its default.
            if (Equals(model, default(T))) throw new ArgumentNullException("model");
            var buffer = new StringBuilder();
            PropertyInfo[] modelFields = model.GetType().GetProperties();
            string nonce = Guid.NewGuid().ToString("N");
            foreach (var property in modelFields)
            {
                object[] fieldAttributes = typeof(T).GetProperty(property.Name).GetCustomAttributes(typeof(ModelFieldAttribute), false);
                // Every public property must be a string, or this cast throws.
                var value = (string)model.GetType().GetProperty(property.Name).GetValue(model, null);
                if (fieldAttributes.Length != 1)
                    throw new ApplicationException(string.Format("Model property {0} is not properly attributed.", property.Name));

                var attribute = (ModelFieldAttribute)fieldAttributes[0];
                if (attribute.Required && string.IsNullOrEmpty(value))
                    throw new ApplicationException(string.Format("Model property {0} is a required field.", property.Name));

                if (!string.IsNullOrEmpty(value))
                {
                    if (buffer.Length > 0) buffer.Append("&");
                    buffer.Append(EncodeKeyValue(attribute.Key, value, nonce));
                }
            }
            return buffer.ToString();
        }
    }
}
