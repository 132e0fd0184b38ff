using System;
using System.IO;
using System.Security;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using ICSharpCode.SharpZipLib.Zip;

namespace Sage.Ssdp.Security.Client.Sdk
{
    /// <summary>
    /// A signed update archive: one payload file and beside it "&lt;payload&gt;.sig", the base64
    /// RSA/SHA-256 signature of the payload made with the principal's key. The payload is
    /// unpacked into the output directory and handed out only when the signature verifies
    /// against the principal's certificate.
    /// </summary>
    public class SignedZip
    {
        private const string SignatureSuffix = ".sig";
        private readonly ZipFile zip;
        private string outputDirectory = string.Empty;
        private string principalsSignature;
        private string fileName;

        public SignedZip(ZipFile zip)
        {
            this.zip = zip;
        }

        public void SetOutputDirectory(string directory) { outputDirectory = directory; }

        public void SetPrincipalsSignature(string certificate) { principalsSignature = certificate; }

        public string GetFileName() { return fileName; }

        public FileStream GetFile()
        {
            ZipEntry payload = null, signature = null;
            foreach (ZipEntry entry in zip)
            {
                if (!entry.IsFile) continue;
                if (entry.Name.EndsWith(SignatureSuffix, StringComparison.OrdinalIgnoreCase)) signature = entry;
                else payload = entry;
            }
            if (payload == null)
                throw new FileNotFoundException("The archive holds no file.");
            fileName = Path.GetFileName(payload.Name);
            string target = Path.Combine(outputDirectory, fileName);
            byte[] data;
            using (Stream s = zip.GetInputStream(payload))
            using (MemoryStream ms = new MemoryStream())
            {
                s.CopyTo(ms);
                data = ms.ToArray();
            }
            File.WriteAllBytes(target, data);

            if (signature == null || signature.Name != payload.Name + SignatureSuffix)
                throw new SecurityException("The archive is not signed.");
            if (string.IsNullOrEmpty(principalsSignature))
                throw new SecurityException("No principal certificate to verify against.");
            byte[] sig;
            using (StreamReader r = new StreamReader(zip.GetInputStream(signature)))
                sig = Convert.FromBase64String(r.ReadToEnd().Trim());
            X509Certificate2 cert = new X509Certificate2(Convert.FromBase64String(principalsSignature));
            using (RSA rsa = cert.GetRSAPublicKey())
            {
                if (rsa == null || !rsa.VerifyData(data, sig, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1))
                    throw new SecurityException("The signature does not verify.");
            }
            return new FileStream(target, FileMode.Open, FileAccess.Read);
        }
    }
}
