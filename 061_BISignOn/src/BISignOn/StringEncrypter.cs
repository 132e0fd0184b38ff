using Evdavia.NET.Functions.General;

namespace BISignOn
{
    /// <summary>
    /// Encrypts the passwords the sign-on keeps in the user settings (stored after an "ENCRYPT:"
    /// prefix) with the shared Blowfish class; the key stays the placeholder the launch code
    /// uses for its own keys.
    /// </summary>
    internal static class StringEncrypter
    {
        private const string ENCRYPT_KEY = "<SETTINGS_ENCRYPT_KEY>";

        public static string EncryptString(string Text)
        {
            return new clsBlowfish().EncryptString(Text, ENCRYPT_KEY, false, 10);
        }

        public static string DecryptString(string Text)
        {
            return new clsBlowfish().DecryptString(Text, ENCRYPT_KEY, false);
        }
    }
}
