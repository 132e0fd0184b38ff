using System;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;

namespace Sage.Ssdp.Security.Client
{
    /// <summary>
    /// Checks that a plug-in assembly is signed: it must carry a strong name whose RSA/SHA-1
    /// signature verifies, against the public key it names, over the image hash (all headers
    /// with the checksum and certificate-table entry zeroed, then every section with the
    /// signature blob left out).
    /// </summary>
    public static class AuthenticationHelper
    {
        public static bool AuthenticateSignedAssembly(string file)
        {
            try
            {
                byte[] publicKey = AssemblyName.GetAssemblyName(file).GetPublicKey();
                if (publicKey == null || publicKey.Length <= 12)
                    return false;
                byte[] image = File.ReadAllBytes(file);
                byte[] signature;
                byte[] hash = StrongHash(image, out signature);
                if (hash == null || signature == null)
                    return false;
                Array.Reverse(signature);
                byte[] blob = new byte[publicKey.Length - 12];
                Buffer.BlockCopy(publicKey, 12, blob, 0, blob.Length);
                using (RSACryptoServiceProvider rsa = new RSACryptoServiceProvider())
                {
                    rsa.ImportCspBlob(blob);
                    return rsa.VerifyHash(hash, CryptoConfig.MapNameToOID("SHA1"), signature);
                }
            }
            catch
            {
                return false;
            }
        }

        private static byte[] StrongHash(byte[] image, out byte[] signature)
        {
            signature = null;
            if (BitConverter.ToUInt16(image, 0) != 0x5a4d) return null;
            int pe = BitConverter.ToInt32(image, 60);
            if (BitConverter.ToUInt32(image, pe) != 0x4550) return null;
            int sections = BitConverter.ToUInt16(image, pe + 6);
            int optional = pe + 24;
            bool pe32plus = BitConverter.ToUInt16(image, optional) == 0x20b;
            int dataDirs = optional + (pe32plus ? 112 : 96);
            int headerEnd = optional + BitConverter.ToUInt16(image, pe + 20);
            int sectionTable = headerEnd;
            int headersLength = sectionTable + sections * 40;

            byte[] headers = new byte[headersLength];
            Buffer.BlockCopy(image, 0, headers, 0, headersLength);
            Array.Clear(headers, optional + 64, 4);      // checksum
            Array.Clear(headers, dataDirs + 4 * 8, 8);   // certificate table entry

            int cliRva = BitConverter.ToInt32(image, dataDirs + 14 * 8);
            int cliOffset = RvaToOffset(image, sectionTable, sections, cliRva);
            if (cliOffset < 0) return null;
            int snRva = BitConverter.ToInt32(image, cliOffset + 32);
            int snSize = BitConverter.ToInt32(image, cliOffset + 36);
            int snOffset = RvaToOffset(image, sectionTable, sections, snRva);
            if (snOffset < 0 || snSize <= 0) return null;
            signature = new byte[snSize];
            Buffer.BlockCopy(image, snOffset, signature, 0, snSize);

            using (SHA1 sha = SHA1.Create())
            {
                sha.TransformBlock(headers, 0, headersLength, null, 0);
                for (int i = 0; i < sections; i++)
                {
                    int h = sectionTable + i * 40;
                    int size = BitConverter.ToInt32(image, h + 16);
                    int start = BitConverter.ToInt32(image, h + 20);
                    if (snOffset >= start && snOffset < start + size)
                    {
                        sha.TransformBlock(image, start, snOffset - start, null, 0);
                        int after = snOffset + snSize;
                        sha.TransformBlock(image, after, start + size - after, null, 0);
                    }
                    else
                    {
                        sha.TransformBlock(image, start, size, null, 0);
                    }
                }
                sha.TransformFinalBlock(new byte[0], 0, 0);
                return sha.Hash;
            }
        }

        private static int RvaToOffset(byte[] image, int sectionTable, int sections, int rva)
        {
            for (int i = 0; i < sections; i++)
            {
                int h = sectionTable + i * 40;
                int va = BitConverter.ToInt32(image, h + 12);
                int size = BitConverter.ToInt32(image, h + 16);
                if (rva >= va && rva < va + size)
                    return rva - va + BitConverter.ToInt32(image, h + 20);
            }
            return -1;
        }
    }
}
