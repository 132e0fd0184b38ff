using System;

namespace System.IO
{
    /// <summary> Internal AES parameters for the library. </summary>
    public static class AesConstants
    {
        /// <summary> The name of the algorithm used for encryption and decryption. </summary>
        public const string CipherName = "AES";

        /// <summary> The encryption and decryption cipher to use with the algorithm. </summary>
        public const string CipherMode = "AES/CTR/NoPadding";

        /// <summary> The byte index of which the file identification starts. </summary>
        public const long IdentifierOffset = 0;

        /// <summary> The file identification size in bytes. </summary>
        public const long IdentifierSize = 16;

        /// <summary> The byte index of which the file length starts. </summary>
        public const long LengthOffset = IdentifierOffset + IdentifierSize;

        /// <summary> The file length size in bytes. </summary>
        public const long LengthSize = 8;

        /// <summary> The byte index of which the file block count starts. </summary>
        public const long BlocksOffset = LengthOffset + LengthSize;

        /// <summary> The file block count size in bytes. </summary>
        public const long BlocksSize = 8;

        /// <summary> The byte index of which the cryptographic IV starts. </summary>
        public const long IVOffset = BlocksOffset + BlocksSize;

        /// <summary> The cryptographic IV size in bytes. </summary>
        public const long IVSize = 16;

        /// <summary> The byte index of which the encrypted file hash starts. </summary>
        public const long HashOffset = IVOffset + IVSize;

        /// <summary> The encrypted file hash size in bytes. </summary>
        public const long HashSize = 16;

        /// <summary> The total byte size of which the file header consists. </summary>
        public const long HeaderSize = HashOffset + HashSize;

        /// <summary> The size in bytes of an encrypted block. </summary>
        public const long BlockSize = 4096;

        /// <summary> The key size in bytes of the encryption algorithm. </summary>
        public const long KeySize = 32;

        /// <summary> The original (version 1) Guid identifier found in encrypted files. </summary>
        public static readonly Guid V1Identifier = new Guid("052BBD9A-E435-49D4-9AF2-06AD874251F5");

        /// <summary> The latest (version 2) Guid identifier that SHOULD be found in encrypted files. </summary>
        public static readonly Guid V2Identifier = new Guid("052BBD9B-E435-49D4-9AF2-06AD874251F5");

        /// <summary> Error message when attempting to read past the stream end. </summary>
        public const string ErrorRead = "Attempt to read past end of stream.";

        /// <summary> Error message when file hash does not match the hash in header. </summary>
        public const string ErrorHash = "Invalid hash value or corrupted stream header.";

        /// <summary> Error message when stream is not a valid encrypted stream. </summary>
        public const string ErrorSignature = "Not a valid encrypted stream.";

        /// <summary> Error message when destination stream is invalid. </summary>
        public const string ErrorInvalid = "Invalid encrypted stream.";
    }
}
