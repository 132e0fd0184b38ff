/*
 * Encrypts a string with clsBlowfish and writes the result as Windows-1252 bytes in decimal,
 * separated by semicolons. Unscramble parses that list back into bytes, decodes them with the same
 * code page and then decrypts. Both helpers must use code page 1252 so each byte value maps to the
 * same character in both directions.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Evdavia.NET.Publishing
{
    class CByteStringScrambler
    {
        public string Scramble(string value, string key)
        {
            var blowfish = new clsBlowfish();
            var encryptedString = blowfish.EncryptString(value, key, false, 10);
            return GetUnicodeStringAsByteString(encryptedString);
        }

        public string Unscramble(string value, string key)
        {
            var blowfish = new clsBlowfish();
            var decryptedString = blowfish.DecryptString(GetUnicodeByteStringAsString(value), key, false);
            return decryptedString;
        }

        private string GetUnicodeByteStringAsString(string ByteString)
        {
            var bytes = new List<byte>();
            byte[] theBytes = null;
            string[] ByteStringArray = ByteString.Split(new[] { ";" }, StringSplitOptions.None);
            for (int i = 0; i < ByteStringArray.Length; i++)
            {
                // Each piece must be a decimal value from 0 to 255, or Convert.ToByte throws. An
                // empty input also throws, because it splits into a single empty piece.
                bytes.Add(Convert.ToByte(ByteStringArray[i]));
            }
            theBytes = bytes.ToArray();
            return Encoding.GetEncoding(1252).GetString(theBytes);
        }

        private string GetUnicodeStringAsByteString(string InString)
        {
            string ByteString = "";
            byte[] theBytes = null;
            theBytes = Encoding.GetEncoding(1252).GetBytes(InString);
            for (int i = 0; i <= theBytes.Length - 1; i++)
            {
                // Adds the separator only before the second and later bytes, so "Ab" becomes
                // "65;98" with no trailing semicolon, and an empty input returns "".
                if (ByteString != "")
                {
                    ByteString = ByteString + ";";
                }
                ByteString = ByteString + theBytes[i];
            }
            return ByteString;
        }
    }
}
