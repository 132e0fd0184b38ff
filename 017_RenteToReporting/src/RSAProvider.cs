/*
 * Holds an RSA key-exchange key pair of at least 3072 bits in a named key container, hands out its
 * public key as a PUBLICKEYBLOB and decrypts data sent under that key. On Windows it drives the
 * CryptoAPI through P/Invoke. The constructor opens a provider context, and GetPublicKey loads or
 * generates the key pair on first use and caches its handle. DecryptData calls GetPublicKey itself
 * when no key is loaded yet. Elsewhere every call goes to an RSACryptoServiceProvider built over
 * the same container. Dispose destroys the key handle and then releases the context.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Security.Cryptography;

namespace RenteTo.Reporting
{
    class RSAProvider : IDisposable
    {
        #region Pinvoke definition

        /// <summary>
        /// Every import sets SetLastError, so the parameterless Win32Exception thrown after a
        /// failed call reports that call's error code.
        /// </summary>
        [DllImport("advapi32.dll", EntryPoint = "CryptAcquireContext", SetLastError = true, CharSet = CharSet.Auto)]
        static extern bool CryptAcquireContext(ref IntPtr phProv, string pszContainer, string pszProvider, int dwProvType, int dwFlags);

        [DllImport("advapi32.dll", EntryPoint = "CryptGetUserKey", SetLastError = true)]
        static extern bool CryptGetUserKey(IntPtr hProv, int dwKeySpec, ref IntPtr phUserKey);

        [DllImport("advapi32.dll", EntryPoint = "CryptGenKey", SetLastError = true)]
        static extern bool CryptGenKey(IntPtr hProv, int Algid, int dwFlags, ref IntPtr phKey);

        [DllImport("advapi32.dll", EntryPoint = "CryptGetKeyParam", SetLastError = true)]
        static extern bool CryptGetKeyParam(IntPtr hKey, int dwParam, byte[] pbData, ref int pdwDataLen, int dwFlags);

        [DllImport("advapi32.dll", EntryPoint = "CryptExportKey", SetLastError = true)]
        static extern bool CryptExportKey(IntPtr hKey, IntPtr hExpKey, int dwBlobType, int dwFlags, byte[] pbData, ref int pdwDataLen);

        [DllImport("advapi32.dll", EntryPoint = "CryptDestroyKey", SetLastError = true)]
        static extern bool CryptDestroyKey(IntPtr hKey);

        [DllImport("advapi32.dll", EntryPoint = "CryptDecrypt", SetLastError = true)]
        static extern bool CryptDecrypt(IntPtr hKey, IntPtr hHash, int Final, int dwFlags, byte[] pbData, ref int pdwDataLen);

        [DllImport("advapi32.dll", EntryPoint = "CryptReleaseContext", SetLastError = true)]
        static extern bool CryptReleaseContext(IntPtr hProv, int dwFlags);

        #endregion

        private int _providerType = PROV_RSA_AES;
        private string _providerName = AES_PROVIDER;
        private string _containerName = "Sage 100 ERP";
        /// <summary>
        /// Initial guess for the export buffer; ExportPublicKey grows it when the blob needs more
        /// and trims it when the blob needs less.
        /// </summary>
        private int _defaultBufferSize = 512;

        private IntPtr _hProvider = IntPtr.Zero;
        /// <summary>
        /// Set lazily by GetPublicKey; zero means no key pair has been loaded or generated yet, and
        /// DecryptData relies on that to trigger loading.
        /// </summary>
        private IntPtr _hKeyPair = IntPtr.Zero;

        // Away from Windows there is no CryptoAPI: .NET's RSA provider keeps the key pair in the
        // same named container and gives the same PUBLICKEYBLOB.
        private RSACryptoServiceProvider _managedProvider;

        #region RSA constants

        private const int PROV_RSA_AES = 24;

        private const string AES_PROVIDER = "Microsoft Enhanced RSA and AES Cryptographic Provider";
        /// <summary>
        /// Minimum accepted key size in bits, and the size of any key generated here.
        /// </summary>
        private const int KEY_LENGTH = 3072;

        private const int CRYPT_VERIFYCONTEXT = unchecked((int)0XF0000000);
        private const int AT_KEYEXCHANGE = 1;
        private const int PUBLICKEYBLOB = 6;
        private const int KP_KEYLEN = 9;
        private const int CRYPT_NEWKEYSET = 0x8;
        private const int CRYPT_DELETEKEYSET = 0x10;
        private const int CRYPT_SILENT = 0x40;

        #endregion

        public RSAProvider()
        {
            // Off Windows only the managed provider is used; _hProvider stays zero, and every
            // other method takes its managed branch first.
            if (!Win32.OnWindows)
            {
                _managedProvider = new RSACryptoServiceProvider(KEY_LENGTH, new CspParameters(_providerType, null, _containerName));
                return;
            }

            // On Windows XP the provider name carries a prototype suffix.
            if (Environment.OSVersion.Version.Major == 5 && Environment.OSVersion.Version.Minor == 1)
            {
                _providerName += " (Prototype)";
            }

            // Each fallback below runs only if every earlier attempt failed: open the existing
            // container, create it, delete and recreate it, and finally take a temporary context
            // with no named container.
            bool success = CryptAcquireContext(ref _hProvider, _containerName,
                _providerName, _providerType, CRYPT_SILENT);
            
            // Create the key container if it doesn't exist yet.
            if (!success)
            {
                success = CryptAcquireContext(ref _hProvider, _containerName,
                    _providerName, _providerType,
                    CRYPT_SILENT | CRYPT_NEWKEYSET);
            }
            
            // The key container can't be opened: delete it and create it again.
            if (!success)
            {
                // CRYPT_DELETEKEYSET removes the container and leaves no usable handle, hence the
                // second call to create it.
                success = CryptAcquireContext(ref _hProvider, _containerName,
                    _providerName, _providerType, CRYPT_SILENT 
                    | CRYPT_DELETEKEYSET);
                if (success)
                {
                    success = CryptAcquireContext(ref _hProvider, _containerName,
                        _providerName, _providerType, 
                        CRYPT_SILENT | CRYPT_NEWKEYSET);
                }
            }
            
            // Using the default key container
            if (!success)
            {
                // A verify context holds no persisted keys, so a key pair generated under it lasts
                // only as long as this handle.
                success = CryptAcquireContext(ref _hProvider, null, _providerName,
                    _providerType, CRYPT_VERIFYCONTEXT | CRYPT_SILENT);
            }
            
            if (!success)
            {
                throw new Win32Exception();
            }
        }

        public byte[] GetPublicKey()
        {
            if (_managedProvider != null)
            {
                return _managedProvider.ExportCspBlob(false);
            }

            // A key pair already loaded by an earlier call is exported again rather than fetched
            // anew.
            if (_hKeyPair != IntPtr.Zero)
            {
                return ExportPublicKey();
            }

            IntPtr hUserKey = IntPtr.Zero;
            bool success = CryptGetUserKey(_hProvider, AT_KEYEXCHANGE, ref hUserKey);

            if (success)
            {
                // KP_KEYLEN returns the key size in bits as a 4-byte integer, read little-endian;
                // a stored 2048-bit key fails the 3072 check and is destroyed so that a new one is
                // generated below.
                int keyLength = 4;
                byte[] data = new byte[keyLength];
                success = CryptGetKeyParam(hUserKey, KP_KEYLEN, data,
                    ref keyLength, 0);
                success = success && (BitConverter.ToInt32(data, 0) >= KEY_LENGTH);
                // Reset the key pair.
                if (!success)
                {
                    CryptDestroyKey(hUserKey);
                }
            }
            // success is true here only if the stored key existed and was long enough; a failed
            // CryptGetUserKey leaves it false and falls through to CryptGenKey, which takes the
            // key size in the upper 16 bits of its flags: 3072 << 16 is 0x0C000000.
            if (success)
            {
                _hKeyPair = hUserKey;
                return ExportPublicKey();
            }

            // Create a new key pair.
            success = CryptGenKey(_hProvider, AT_KEYEXCHANGE,
                KEY_LENGTH << 16, ref hUserKey);

            if (!success)
            {
                throw new Win32Exception();
            }

            _hKeyPair = hUserKey;

            return ExportPublicKey();
        }

        private byte[] ExportPublicKey()
        {
            // The first call uses 512 bytes; if the blob needs more, CryptExportKey fails and
            // writes the needed size into publicKeyLength, which sizes the retry.
            int publicKeyLength = _defaultBufferSize;
            byte[] pbPublicKey = new byte[publicKeyLength];
            bool success = CryptExportKey(_hKeyPair, IntPtr.Zero, PUBLICKEYBLOB,
                0, pbPublicKey, ref publicKeyLength);

            if (!success)
            {
                pbPublicKey = new byte[publicKeyLength];
                success = CryptExportKey(_hKeyPair, IntPtr.Zero, PUBLICKEYBLOB,
                    0, pbPublicKey, ref publicKeyLength);
            }

            if (!success)
            {
                throw new Win32Exception();
            }

            // The call reports the bytes actually written: for a 3072-bit key the blob is 8 header
            // bytes, 12 RSAPUBKEY bytes and a 384-byte modulus, 404 in all, so the 512-byte buffer
            // is trimmed to 404.
            if (publicKeyLength != pbPublicKey.GetLength(0))
            {
                byte[] newData = new byte[publicKeyLength];
                Array.Copy(pbPublicKey, newData, publicKeyLength);
                pbPublicKey = newData;
            }

            return pbPublicKey;
        }

        public byte[] DecryptData(byte[] data)
        {
            // CryptDecrypt takes the cipher text least significant byte first, .NET most
            // significant byte first.
            if (_managedProvider != null)
            {
                // The reversal happens in place, so the caller's array is left reversed; passing
                // false to Decrypt selects PKCS#1 v1.5 padding, as CryptDecrypt does with flags 0.
                Array.Reverse(data);
                return _managedProvider.Decrypt(data, false);
            }

            if (_hKeyPair == IntPtr.Zero)
            {
                // Called only to load or generate the key pair; the exported blob is discarded.
                GetPublicKey();
            }

            // CryptDecrypt works in place: it overwrites data with the plain text and sets length
            // to its size, which is shorter than the cipher text once the padding is stripped;
            // Final = 1 marks this as the last block.
            int length = data.GetLength(0);
            bool success = CryptDecrypt(_hKeyPair, IntPtr.Zero, 1, 0, data,
                ref length);

            if (!success)
            {
                throw new Win32Exception();
            }

            byte[] decryptedData = new byte[length];
            Array.Copy(data, decryptedData, length);

            return decryptedData;
        }

        public void Dispose()
        {
            if (_managedProvider != null)
            {
                _managedProvider.Dispose();
            }
            _managedProvider = null;
            // The key handle is destroyed before the context it came from is released; each field
            // is zeroed so a second Dispose does nothing.
            if (_hKeyPair != IntPtr.Zero)
            {
                CryptDestroyKey(_hKeyPair);
            }
            _hKeyPair = IntPtr.Zero;
            if (_hProvider != IntPtr.Zero)
            {
                CryptReleaseContext(_hProvider, 0);
            }
            _hProvider = IntPtr.Zero;
        }
    }
}
