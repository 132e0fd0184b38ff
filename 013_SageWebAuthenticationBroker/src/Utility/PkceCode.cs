/*
 * Generates a PKCE code verifier and its challenge once, at construction, and exposes them
 * read-only. The verifier is 43 random characters from a fixed alphabet. For S256 the challenge is
 * the SHA-256 of the verifier's UTF-8 bytes in base64url form; for Plain it is the verifier
 * itself. The constructor sets CodeType, then CodeVerifier, because GenerateCodeChallenge depends
 * on both.
 */
using System;
using System.Collections.Generic;
using System.Security.Cryptography;
using System.Text;
using System.Text.RegularExpressions;
using Sage.WebAuthenticationBroker.Interfaces;

namespace Sage.WebAuthenticationBroker.Utility
{
    public class PkceCode : IPkceCode
    {
        private const string Chars = "abcdefghijklmnopqrstuvwxyz123456789";

        private string GenerateNonce()
        {
            using (RandomNumberGenerator random = RandomNumberGenerator.Create())
            {
                char[] text = new char[43];
                // Four random bytes are drawn for each of the 43 characters, and each group of
                // four is read as one UInt32.
                byte[] buffer = new byte[text.Length * 4];

                random.GetBytes(buffer);

                for (int i = 0; i < text.Length; i++)
                {
                    // Each UInt32 is reduced modulo the 35-character alphabet: a value of 100
                    // gives 100 % 35 = 30, which selects '5'.
                    text[i] = Chars[(int)(BitConverter.ToUInt32(buffer, i * 4) % (uint)Chars.Length)];
                }

                return new string(text);
            }
        }

        private string GenerateCodeChallenge(string codeVerifier)
        {
            if (CodeType == PkceCodeType.Plain)
            {
                return codeVerifier;
            }

            using (SHA256 hasher = SHA256.Create())
            {
                // A 32-byte SHA-256 digest is 44 base64 characters ending in one '='. The
                // replacements turn it into the 43-character base64url form.
                string challenge = Convert.ToBase64String(hasher.ComputeHash(Encoding.UTF8.GetBytes(codeVerifier)));

                foreach (var replacement in Replacements)
                {
                    challenge = Regex.Replace(challenge, replacement.Key, replacement.Value);
                }

                return challenge;
            }
        }
        /// <summary>
        /// Maps '+' to '-' and '/' to '_', and strips trailing '=' padding. The three patterns do
        /// not affect each other, so their order does not matter.
        /// </summary>
        private static readonly Dictionary<string, string> Replacements = new Dictionary<string, string>
        {
            { "\\+", "-" },
            { "\\/", "_" },
            { "=+$", "" },
        };

        public PkceCode(PkceCodeType codeType)
        {
            CodeType = codeType;
            CodeVerifier = GenerateNonce();
            CodeChallenge = GenerateCodeChallenge(CodeVerifier);
        }

        public PkceCodeType CodeType { get; }

        public string CodeVerifier { get; }

        public string CodeChallenge { get; }

        public string ChallengeType
        {
            get
            {
                // Gives the enum member name, "Plain" or "S256".
                return CodeType.ToString();
            }
        }
    }
}
