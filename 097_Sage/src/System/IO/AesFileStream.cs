/*
 * Presents a password-protected file as an ordinary seekable Stream by storing it as a 64-byte
 * header followed by 4096-byte blocks, each encrypted on its own with AES in CTR mode under a key
 * taken from the SHA-256 of the password. The header holds the identifier, the logical length, the
 * allocated block count, the IV and an encrypted MD5 of those first 48 bytes, and that hash is how
 * a wrong password or a foreign file is detected on open. Reads and writes go through a single
 * decrypted block kept in memory. Switching to another block, Flush or Dispose encrypts that block
 * and writes it back. Any change to the length or the block count rewrites the whole header.
 */
using System.Security.Cryptography;
using System.Text;
using Org.BouncyCastle.Crypto;
using Org.BouncyCastle.Crypto.Digests;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Security;

namespace System.IO
{
    /// <summary> Encrypting file stream. Uses AES/CTR/NoPadding. </summary>
    public class AesFileStream : Stream
    {
        /// <summary>
        /// Reused for every header check; BouncyCastle's DoFinal resets the digest, so each
        /// ComputeHash call starts fresh.
        /// </summary>
        private readonly IDigest _hash = new MD5Digest();

        private readonly Byte[] _identifier = AesConstants.V2Identifier.ToByteArray();
        /// <summary>
        /// Scratch copy of the 64-byte on-disk header, filled by InitializeExisting and rebuilt by
        /// WriteHeader.
        /// </summary>
        private readonly Byte[] _header = new Byte[AesConstants.HeaderSize];
        /// <summary>
        /// Holds ciphertext read from disk before decryption; the decrypted data lives in _cached
        /// instead.
        /// </summary>
        private readonly Byte[] _buffer = new Byte[AesConstants.BlockSize];

        private readonly Byte[] _append = new Byte[AesConstants.BlockSize]; // Appended blocks are always zeroed, so we know this is always empty.
        private readonly Byte[] _aesKey = new Byte[AesConstants.KeySize];

        private readonly Boolean _canRead, _canReadSeek;
        private readonly Boolean _canWrite, _canWriteSeek;

        private IBufferedCipher _encoder, _decoder;

        private FileStream _innerStream;
        private Byte[] _aesIV;

        /// <summary>
        /// The one decrypted block in memory; Write changes it in place, so it can differ from disk
        /// until it is written back. A _cachedIndex of -1 means no block is held.
        /// </summary>
        private Byte[] _cached;
        private Int64 _cachedIndex = -1;
        /// <summary>
        /// Logical stream length from the header, which Length returns; the file on disk is usually
        /// larger because blocks are whole 4096-byte units.
        /// </summary>
        private Int64 _cachedLength;

        private Int64 _position;
        /// <summary>
        /// Number of blocks allocated on disk; block indexes at or above this must be appended
        /// before ReadBlock will accept them.
        /// </summary>
        private Int64 _blocks;

        private Boolean _disposed;

        /// <summary>
        /// Adds a zeroed block at the end. The header is rewritten in finally so the stored count
        /// follows _blocks even if the block write throws. The logical length is not changed here.
        /// </summary>
        private void AppendBlock()
        {
            try
            {
                WriteBlock(_blocks++, _append);
            }
            finally
            {
                WriteBlockCount();
            }
        }

        /// <summary>
        /// Returns the MD5 of the given range, which is 16 bytes and so matches HashSize.
        /// </summary>
        private Byte[] ComputeHash(Byte[] source, Int32 index, Int32 count)
        {
            _hash.BlockUpdate(source, index, count);

            var result = new Byte[_hash.GetDigestSize()];
            _hash.DoFinal(result, 0);

            return result;
        }

        /// <summary>
        /// SHA-256 yields exactly 32 bytes, filling the whole KeySize key.
        /// </summary>
        private void ComputeKey(String password)
        {
            if (String.IsNullOrWhiteSpace(password))
            {
                throw new ArgumentNullException("password");
            }

            using (var sha256 = new SHA256CryptoServiceProvider())
            {
                var computed = sha256.ComputeHash(Encoding.UTF8.GetBytes(password));
                Array.Copy(computed, _aesKey, computed.Length);
            }
        }

        /// <summary>
        /// Both ciphers share one key and IV. The encoder and decoder are separate objects, so the
        /// state of one never affects the other.
        /// </summary>
        private void CreateCiphers()
        {
            var parameters = new ParametersWithIV(ParameterUtilities.CreateKeyParameter(AesConstants.CipherName, _aesKey), _aesIV);

            _encoder = CipherUtilities.GetCipher(AesConstants.CipherMode);
            _decoder = CipherUtilities.GetCipher(AesConstants.CipherMode);

            _encoder.Init(true, parameters);
            _decoder.Init(false, parameters);
        }

        /// <summary>
        /// Resetting after each call returns the cipher to its starting counter, so every block is
        /// decrypted from the same key stream start and blocks can be handled in any order.
        /// </summary>
        private Byte[] Decrypt256(Byte[] source)
        {
            try
            {
                return _decoder.DoFinal(source);
            }
            finally
            {
                _decoder.Reset();
            }
        }

        private Byte[] Encrypt256(Byte[] source)
        {
            try
            {
                return _encoder.DoFinal(source);
            }
            finally
            {
                _encoder.Reset();
            }
        }

        /// <summary>
        /// Requires read and seek access. Files written under the V1 identifier fail the identifier
        /// check here, since only V2 is compared.
        /// </summary>
        private void InitializeExisting()
        {
            if (!_canReadSeek)
            {
                throw new NotSupportedException();
            }

            _innerStream.Seek(0, SeekOrigin.Begin);

            // The header is 64 bytes, so a shorter read means a truncated file.
            if (_innerStream.Read(_header, 0, _header.Length) != AesConstants.HeaderSize)
            {
                throw new EndOfStreamException();
            }

            if (!_header.Copy(AesConstants.IdentifierOffset, AesConstants.IdentifierSize).Compare(_identifier))
            {
                throw new CryptographicException(AesConstants.ErrorSignature);
            }

            _cachedLength = BitConverter.ToInt64(_header, (Int32)AesConstants.LengthOffset);
            _blocks = BitConverter.ToInt64(_header, (Int32)AesConstants.BlocksOffset);

            _aesIV = _header.Copy(AesConstants.IVOffset, AesConstants.IVSize);

            CreateCiphers();

            // Recomputes the encrypted MD5 of the identifier, length, block count and IV (bytes 0
            // to 47). A different password gives a different key and so a different encrypted
            // hash, which raises ErrorHash here.
            var hash = Encrypt256(ComputeHash(_header, 0, (Int32)(AesConstants.IVOffset + AesConstants.IVSize)));

            if (!_header.Copy(AesConstants.HashOffset, AesConstants.HashSize).Compare(hash))
            {
                throw new CryptographicException(AesConstants.ErrorHash);
            }

            _position = 0;
        }

        /// <summary>
        /// The 16 bytes of a fresh GUID serve as the IV. An empty header is written at once, so a
        /// new file needs write and seek access.
        /// </summary>
        private void InitializeNew()
        {
            _aesIV = Guid.NewGuid().ToByteArray();

            _cachedLength = 0;
            _position = 0;
            _blocks = 0;

            CreateCiphers();
            WriteHeader(_cachedLength, _blocks);
        }

        private Byte[] ReadBlock(Int64 block)
        {
            if (!_canReadSeek)
            {
                throw new NotSupportedException();
            }

            if (block >= _blocks)
            {
                throw new ArgumentOutOfRangeException("block");
            }

            // The cached array itself is returned, not a copy; Write relies on this to change the
            // block in place.
            if (_cachedIndex == block)
            {
                return _cached;
            }

            // 1. Write any cached block if it is invalid.

            if (_canWrite && _cachedIndex >= 0)
            {
                // The block about to be replaced may hold unsaved writes, so it is encrypted back
                // first; it is written even if unchanged.
                WriteBlock(_cachedIndex, _cached);
            }

            // 2. Read and return the requested block.

            _innerStream.Seek(block.BlockToFileOffset(), SeekOrigin.Begin);

            // Block n starts at n * 4096 + 64, so block 2 is read from byte 8256. A short read
            // means the file holds fewer blocks than the header claims.
            if (_innerStream.Read(_buffer, 0, _buffer.Length) != AesConstants.BlockSize)
            {
                throw new EndOfStreamException();
            }

            _cachedIndex = block;
            _cached = Decrypt256(_buffer);

            return _cached;
        }

        private void WriteBlock(Int64 block, Byte[] buffer)
        {
            if (!_canWriteSeek)
            {
                throw new NotSupportedException();
            }

            // CTR with no padding keeps the ciphertext the same size as the 4096-byte block.
            var encrypted = Encrypt256(buffer);

            _innerStream.Seek(block.BlockToFileOffset(), SeekOrigin.Begin);
            _innerStream.Write(encrypted, 0, encrypted.Length);
        }

        private void WriteBlockCount()
        {
            WriteHeader(Length, _blocks);
        }

        /// <summary>
        /// The hash covers the first 48 header bytes and is encrypted with the same cipher,
        /// matching the check in InitializeExisting. The inner stream is left positioned just after
        /// the header.
        /// </summary>
        private void WriteHeader(Int64 length, Int64 blocks)
        {
            if (!_canWriteSeek)
            {
                throw new NotSupportedException();
            }

            _identifier.CopyTo(_header, AesConstants.IdentifierOffset);
            BitConverter.GetBytes(length).CopyTo(_header, AesConstants.LengthOffset);
            BitConverter.GetBytes(blocks).CopyTo(_header, AesConstants.BlocksOffset);

            _aesIV.CopyTo(_header, AesConstants.IVOffset);

            Encrypt256(ComputeHash(_header, 0, (Int32)(AesConstants.IVOffset + AesConstants.IVSize))).CopyTo(_header, AesConstants.HashOffset);

            _innerStream.Seek(0, SeekOrigin.Begin);
            _innerStream.Write(_header, 0, _header.Length);
        }

        private void WriteLength(Int64 length)
        {
            try
            {
                WriteHeader(length, _blocks);
            }
            finally
            {
                // Set in finally, so Length follows the requested value even if the header write
                // fails.
                _cachedLength = length; // Update length cache.
            }
        }

        /// <summary> Dispose of resources allocated by this stream. </summary>
        protected override void Dispose(Boolean disposing)
        {
            if (_disposed || !disposing)
            {
                return;
            }

            try
            {
                // The cached block is committed before the inner stream closes; otherwise pending
                // writes would be lost.
                if (_innerStream != null)
                {
                    Flush();
                }

                _innerStream?.Dispose();
            }
            finally
            {
                // Runs even when Flush or the inner dispose throws, so a second Dispose does
                // nothing.
                _innerStream = null; // Clear reference.
                _disposed = true;    // Mark as disposed.

                base.Dispose(disposing);
            }
        }

        /// <summary> Initializes a new instance of an encrypted file stream for the specified path, password, and mode. </summary>
        public AesFileStream(String path, String password, FileMode mode)
            : this(path, password, mode, FileAccess.ReadWrite, FileShare.Read)
        {
        }

        /// <summary> Initializes a new instance of an encrypted file stream for the specified path, password, mode, and access. </summary>
        public AesFileStream(String path, String password, FileMode mode, FileAccess access)
            : this(path, password, mode, access, FileShare.Read)
        {
        }

        /// <summary> Initializes a new instance of an encrypted file stream that specifies a path, password, mode, access, and share. </summary>
        public AesFileStream(String path, String password, FileMode mode, FileAccess access, FileShare share)
        {
            if (String.IsNullOrWhiteSpace(password))
            {
                throw new ArgumentNullException("password");
            }

            // The buffer size matches the block size, and RandomAccess suits the block-by-block
            // seeking.
            _innerStream = new FileStream(path, mode, access, share, (Int32)AesConstants.BlockSize, FileOptions.RandomAccess);

            try
            {
                _canRead = _innerStream.CanRead;
                _canReadSeek = _innerStream.CanRead && _innerStream.CanSeek;

                _canWrite = _innerStream.CanWrite;
                _canWriteSeek = _innerStream.CanWrite && _innerStream.CanSeek;

                ComputeKey(password);

                // An empty file gets a new header. A file of 1 to 63 bytes cannot hold a header
                // and is rejected. A file of 64 bytes or more is opened and verified.
                if (_innerStream.Length > 0 && _innerStream.Length < AesConstants.HeaderSize)
                {
                    throw new CryptographicException(AesConstants.ErrorInvalid);
                }

                if (_innerStream.Length >= AesConstants.HeaderSize)
                {
                    InitializeExisting();
                }
                else
                {
                    InitializeNew();
                }
            }
            catch
            {
                // Any failure, including a wrong password, closes the file handle before the
                // exception leaves the constructor.
                _innerStream.Dispose();
                _innerStream = null;
                throw;
            }
        }

        /// <summary> Closes the stream. </summary>
        public override void Close()
        {
            try
            {
                Dispose(true);
            }
            finally
            {
                GC.SuppressFinalize(this);
            }
        }

        /// <summary> Flushes any cached data. </summary>
        public override void Flush()
        {
            try
            {
                // Only writable streams write back. The cache is cleared regardless, so the next
                // access reads from disk.
                if (_canWrite && _cachedIndex >= 0)
                {
                    WriteBlock(_cachedIndex, _cached); // commit.
                }
            }
            finally
            {
                _cachedIndex = -1; // invalidate.
                _cached = null;
            }
        }

        /// <summary> Reads decrypted data from the stream into the specified buffer. </summary>
        public override Int32 Read(Byte[] buffer, Int32 offset, Int32 count)
        {
            var length = Length;

            if (!_canRead)
            {
                throw new NotSupportedException();
            }

            // Returns 0 at the logical end; data beyond Length is never exposed even though the
            // last block is longer.
            if (count <= 0 || _position == length)
            {
                return 0;
            }

            var block = _position.ToBlock();

            // ReadBlock rejects indexes at or past _blocks, so a missing block is first appended
            // as zeros.
            if (block >= _blocks)
            {
                AppendBlock();
            }

            var mem = ReadBlock(block);
            var off = _position.ToBlockOffset();

            var result = 0;

            while (count-- > 0 && _position < length)
            {
                result++;

                buffer[offset++] = mem[off++];

                // Stopping here keeps ReadBlock from being asked for the next block when the end
                // falls on a boundary. With length 4096, reading byte 4095 moves the position to
                // 4096, whose block 1 may not exist.
                if (++_position == length)
                {
                    break;
                }

                if (_position.ToBlock() == block)
                {
                    continue;
                }

                block = _position.ToBlock();

                mem = ReadBlock(block);
                off = 0;
            }

            return result;
        }

        /// <summary> Sets the current position of this stream to the given value. </summary>
        public override Int64 Seek(Int64 offset, SeekOrigin origin)
        {
            if (!_innerStream.CanSeek)
            {
                throw new NotSupportedException();
            }

            // Every case goes through the Position setter, so a negative target becomes 0 and a
            // target past the end grows the stream. From length 100, Seek(50, End) makes the
            // length 150.
            switch (origin)
            {
                case SeekOrigin.Begin:   Position = offset; break;
                case SeekOrigin.Current: Position = _position + offset; break;
                case SeekOrigin.End:     Position = Length + offset; break;
                default:                 throw new NotSupportedException();
            }

            return Position;
        }

        /// <summary> Sets the length of this stream to the given value. </summary>
        public override void SetLength(Int64 value)
        {
            var length = Length;

            if (!_canWrite)
            {
                throw new NotSupportedException();
            }

            if (value == length)
            {
                return;
            }

            // The cached block is committed and dropped first, so the truncation and zeroing below
            // see the disk contents.
            Flush();

            try
            {
                Int64 blocks;

                if (value > length)
                {
                    // Growing appends every missing block from the current last block through
                    // value's block. From length 100 with one block, value 5000 covers blocks 0
                    // and 1, so one block is added. The return below still runs the finally that
                    // stores the new length.
                    for (var block = length.ToBlock(); block <= value.ToBlock(); block++)
                    {
                        if (block >= _blocks)
                        {
                            AppendBlock();
                        }
                    }

                    length = value;
                    return;
                }

                // Rounds up: value 5000 needs 2 blocks, value 8192 needs 2, and value 0 needs
                // none.
                blocks = value.ToBlocks();
                length = value;

                if (blocks < _blocks)
                {
                    _blocks = blocks;
                    // Cuts the file to the header plus the kept blocks, e.g. 64 + 2 * 4096 = 8256
                    // bytes for two blocks.
                    _innerStream.SetLength(_blocks.BlockToFileOffset());

                    WriteBlockCount();
                }

                // Bytes past the new end inside the last kept block are zeroed, so a later
                // extension reads zeros instead of old data. For value 5000 the offset is 904, and
                // bytes 904 to 4095 of block 1 are cleared. A multiple of 4096 gives offset 0 and
                // leaves the block alone.
                if (_blocks > 0)
                {
                    var block = ReadBlock(_blocks - 1);
                    var offset = value.ToBlockOffset();

                    if (offset > 0)
                    {
                        block.Zero(offset);
                        WriteBlock(_blocks - 1, block);
                    }
                }
            }
            finally
            {
                // Keeps the position within the new length after shrinking.
                if (_position > length)
                {
                    _position = length;
                }

                WriteLength(length);
            }
        }

        /// <summary> Writes the buffer to the current stream and advances the position. </summary>
        public override void Write(Byte[] buffer, Int32 offset, Int32 count)
        {
            if (!_canWrite)
            {
                throw new NotSupportedException();
            }

            if (count <= 0)
            {
                return;
            }

            var block = _position.ToBlock();

            if (block >= _blocks)
            {
                AppendBlock();
            }

            // mem is the cached array, so each byte copied below changes the cache directly.
            // Nothing reaches disk until another block is read, Flush runs or the stream is
            // disposed.
            var mem = ReadBlock(block);
            var off = _position.ToBlockOffset();

            while (count-- > 0)
            {
                mem[off++] = buffer[offset++];

                _position++;

                // Crossing a boundary appends and loads the next block, and ReadBlock also saves
                // the finished one. Writing 10 bytes at 4090 puts 6 bytes in block 0 and 4 in
                // block 1. Ending exactly on a boundary still appends the next block.
                if (_position.ToBlock() == block)
                {
                    continue;
                }

                block = _position.ToBlock();

                if (block >= _blocks)
                {
                    AppendBlock();
                }

                mem = ReadBlock(block);
                off = 0;
            }

            // The stored length only grows here; writing inside existing data leaves it unchanged.
            if (Length < _position)
            {
                WriteLength(_position);
            }
        }

        /// <summary> Gets a value indicating whether the current stream supports reading. </summary>
        public override Boolean CanRead
        {
            get
            {
                return _canRead;
            }
        }

        /// <summary> Gets a value indicating whether the current stream supports seeking. </summary>
        public override Boolean CanSeek
        {
            get
            {
                return _innerStream.CanSeek;
            }
        }

        /// <summary> Gets a value indicating whether the current stream supports writing. </summary>
        public override Boolean CanWrite
        {
            get
            {
                return _canWrite;
            }
        }

        /// <summary> Gets the length in bytes of the stream. </summary>
        public override Int64 Length
        {
            // Comes from the header, not from the size of the file on disk.
            get
            {
                return _cachedLength;
            }
        }

        /// <summary> Sets the position of the current stream to the given value. </summary>
        public override Int64 Position
        {
            get
            {
                return _position;
            }

            set
            {
                // Negative values become 0. A value past Length calls SetLength, so setting
                // Position extends the stream with zeroed blocks.
                _position = (value < 0) ? 0 : value;

                if (_position > Length)
                {
                    SetLength(_position);
                }
            }
        }
    }
}
