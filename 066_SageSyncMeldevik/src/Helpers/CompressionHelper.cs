/*
 * Turns text into a compact transport string and back. Compress deflates the text with zlib,
 * prefixes the original character count and a colon, then Base64-encodes the result, and
 * Decompress undoes those steps in reverse order. Every conversion between strings and bytes uses
 * the one Encoding given to the constructor, so both ends must use the same one. The private
 * deflate and inflate steps swallow their own exceptions and return an empty string, which the
 * public methods turn into a SystemException; null or empty input just yields an empty string.
 */
using Ionic.Zlib;
using System;
using System.IO;
using System.Text;

namespace Sage.Sync.Meldevik.Helpers
{
    internal class CompressionHelper
    {
        public CompressionHelper(Encoding payloadEncoding)
        {
            if (payloadEncoding == null)
            {
                throw new ArgumentNullException("payloadEncoding");
            }

            PayloadEncoding = payloadEncoding;
        }

        public Encoding PayloadEncoding { get; private set; }

        #region Public Compression Methods
        /// <summary>
        /// Example: "hello" deflates to "5:" followed by the compressed bytes read back as text,
        /// and that whole string is then Base64-encoded.
        /// </summary>
        public string Compress(String strIn)
        {
            string strOut = String.Empty;

            if (!String.IsNullOrEmpty(strIn))
            {
                string strDefalted = DeflateStream(strIn);
                if (strDefalted.Length > 0)
                {
                    string strBase64 = Base64Encode(strDefalted);
                    if (strBase64.Length > 0)
                    {
                        strOut = strBase64;
                    }
                    else
                    {
                        throw new SystemException("Failed to base64 encode");
                    }
                }
                else
                {
                    throw new SystemException("Data compression failed");
                }

            }
            return strOut;

        }

        public string Decompress(String strIn)
        {
            string strOut = String.Empty;

            if (!String.IsNullOrEmpty(strIn))
            {
                // Malformed Base64 makes Convert.FromBase64String throw a FormatException, which
                // is not caught here.
                string strDecodedBase64 = Base64Decode(strIn);
                if (strDecodedBase64.Length > 0)
                {
                    strOut = InflateStream(strDecodedBase64);
                    if (strOut.Length == 0)
                    {
                        throw new SystemException("Data decompression failed");
                    }
                }
                else
                {
                    throw new SystemException("Failed to decode data");
                }
            }

            return strOut;

        }
        #endregion

        #region Private Compression Methods
        private string InflateStream(String strCompressed)
        {
            String strOut = String.Empty;

            try
            {
                // The first colon ends the length prefix; because the prefix holds only digits, a
                // colon inside the compressed payload cannot be mistaken for it.
                int iDelimiterIndex = strCompressed.IndexOf(":");
                if (iDelimiterIndex < 0)
                {  // Invalid Compressed Data
                    return String.Empty;
                }

                // A non-numeric prefix throws here and is absorbed by the catch below, which gives
                // an empty result.
                int iSizeOriginal = Convert.ToInt32(strCompressed.Substring(0, iDelimiterIndex));
                strCompressed = strCompressed.Substring(iDelimiterIndex + 1);

                using (MemoryStream msCompressed = StringToMemoryStream(strCompressed))
                {
                    using (MemoryStream msOut = new MemoryStream())
                    {
                        // leaveOpen true keeps msOut readable after the zlib stream is disposed,
                        // and that disposal is what flushes the last decompressed bytes.
                        using (ZlibStream compressedStream = new ZlibStream(msOut, CompressionMode.Decompress, true))
                        {
                            msCompressed.CopyTo(compressedStream);
                        }
                        strOut = MemoryStreamToString(msOut);
                        // Trims to the recorded length; prefix 5 keeps the first five characters,
                        // and if fewer came out, Substring throws and the method returns empty.
                        strOut = strOut.Substring(0, iSizeOriginal);
                    }
                }
            }
            catch
            {
            }
            return strOut;
        }

        private string DeflateStream(String strIn)
        {
            String strOut = String.Empty;

            try
            {
                using (MemoryStream msBuffer = new MemoryStream())
                {
                    // Closing this stream before msBuffer is read flushes the zlib trailer into
                    // the buffer.
                    using (ZlibStream compressedStream = new ZlibStream(msBuffer, CompressionMode.Compress,
                                CompressionLevel.Default, true))
                    {
                        using (MemoryStream msIn = StringToMemoryStream(strIn))
                        {
                            msIn.CopyTo(compressedStream);
                        };
                    }
                    strOut = MemoryStreamToString(msBuffer);
                }

                if (String.IsNullOrWhiteSpace(strOut))
                {
                    return String.Empty;
                }
                else
                {
                    // strIn.Length counts characters, not encoded bytes, which matches the
                    // Substring truncation in InflateStream.
                    strOut = Convert.ToString(strIn.Length) + ":" + strOut;
                }
            }
            catch
            {
            }
            return strOut;
        }

        private string Base64Encode(string strIn)
        {
            return Convert.ToBase64String(PayloadEncoding.GetBytes(strIn));
        }

        private string Base64Decode(string base64In)
        {
            byte[] decodedBytes = Convert.FromBase64String(base64In);
            return PayloadEncoding.GetString(decodedBytes);
        }

        private MemoryStream StringToMemoryStream(String s)
        {
            return new MemoryStream(PayloadEncoding.GetBytes(s));
        }

        private String MemoryStreamToString(MemoryStream ms)
        {
            byte[] byteArray = ms.ToArray();
            return PayloadEncoding.GetString(byteArray);
        }
        #endregion
    }
}
