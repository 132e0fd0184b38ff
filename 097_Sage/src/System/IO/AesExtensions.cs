using System;

namespace System.IO
{
    /// <summary> Extension methods used internally for the encryption library. </summary>
    public static class AesExtensions
    {
        /// <summary> Rounds the specified value to an encryption block index. </summary>
        public static Int64 ToBlocks(this Int64 value)
        {
            return value.ToBlock() + (value % AesConstants.BlockSize == 0 ? 0 : 1);
        }

        /// <summary> Converts the specified value to an encryption block index. </summary>
        public static Int64 ToBlock(this Int64 value)
        {
            return value / AesConstants.BlockSize;
        }

        /// <summary> Converts the specified value to an encryption block index offset. </summary>
        public static Int64 ToBlockOffset(this Int64 value)
        {
            return value % AesConstants.BlockSize;
        }

        /// <summary> Converts the block number to a file stream offset. </summary>
        public static Int64 BlockToFileOffset(this Int64 block)
        {
            return (block * AesConstants.BlockSize) + AesConstants.HeaderSize;
        }

        /// <summary> Sets the array entries to zero starting at offset. </summary>
        public static void Zero(this Byte[] source, Int64 offset = 0)
        {
            for (var index = offset; index < source.Length; index++)
            {
                source[index] = default(Byte);
            }
        }

        /// <summary> Copies this array into another. </summary>
        public static Byte[] Copy(this Byte[] source)
        {
            var target = new Byte[source.Length];

            for (var index = 0; index < source.Length; index++)
            {
                target[index] = source[index];
            }

            return target;
        }

        /// <summary> Copies a range of this array into another. </summary>
        public static Byte[] Copy(this Byte[] source, Int64 offset, Int64 length)
        {
            var target = new Byte[length];
            var index = 0;

            while (length-- > 0)
            {
                target[index++] = source[offset++];
            }

            return target;
        }

        /// <summary> Compares this array to another of the same length. </summary>
        public static Boolean Compare(this Byte[] source, Byte[] value)
        {
            if (source.Length != value.Length)
            {
                return false;
            }

            for (var index = 0; index < source.Length; index++)
            {
                if (source[index] != value[index])
                {
                    return false;
                }
            }

            return true;
        }
    }
}
