/*
 * Computes the 16-byte MD4 digest of a UTF-8 string, a byte array or a single byte. Each compute
 * method builds a fresh hasher and feeds the input through Append. Append collects bytes in a
 * 64-byte buffer and passes each full block to DigestBlock. FinalizeHash then pads the message,
 * emits the state and resets. DigestBlock folds one block into the four-word state through three
 * 16-step rounds built from MD4FF, MD4GG and MD4HH. The byte count decides where the next byte
 * lands in the buffer and which length the padding records.
 */
using System;
using System.Text;


internal class Md4Hasher
{
    /// <summary>
    /// Each block is 64 bytes, and the last 8 bytes of the final block hold the bit length, so
    /// padding aims for offset 56.
    /// </summary>
    private const int BLOCK_SIZE_BYTES = 64;

    /// <summary>The number of bytes appended so far.</summary>
    private long count;

    /// <summary>A four element array of unsigned 32 bit integers.</summary>
    private uint[] state = new uint[4];

    /// <summary>An array of bytes, the buffer to be transformed.</summary>
    private byte[] buffer = new byte[BLOCK_SIZE_BYTES];

    /// <summary>
    /// Stores the intermediate results in the digest calculation.
    /// </summary>
    private uint[] expandedBuffer = new uint[16];

    public Md4Hasher()
    {
        Initialize();
    }

    /// <summary>
    /// expandedBuffer is not copied because DigestBlock rewrites all 16 words before reading any of
    /// them.
    /// </summary>
    private Md4Hasher(Md4Hasher o) : this()
    {
        state = (uint[])o.state.Clone();
        buffer = (byte[])o.buffer.Clone();
        count = o.count;
    }

    /// <returns>A deep copy.</returns>
    public object Clone()
    {
        return new Md4Hasher(this);
    }

    /// <summary>
    /// Sets the four standard MD4 starting words and clears the partial block, so the instance can
    /// hash a new message.
    /// </summary>
    private void Initialize()
    {
        int i;
        unchecked
        {
            state[0] = 0x67452301;
            state[1] = 0xEFCDAB89;
            state[2] = 0x98BADCFE;
            state[3] = 0x10325476;
        }
        for (i = 0; i < BLOCK_SIZE_BYTES; i++)
        {
            buffer[i] = 0;
        }
        count = 0;
    }

    /// <summary>Appends the byte abyte to the digest buffer.</summary>
    private void Append(byte abyte)
    {
        // The buffer slot is the running count modulo 64, so the count must not change between
        // computing the slot and storing the byte.
        int mc = (int)(count % (long)BLOCK_SIZE_BYTES);
        buffer[mc] = abyte;
        // Filling slot 63 completes a block, which is digested at once, so the buffer never holds
        // a full unprocessed block.
        if (mc == BLOCK_SIZE_BYTES - 1)
        {
            DigestBlock(ref buffer, 0);
        }
        count++;
    }

    /// <summary>Appends the byte array, starting at the specified index, for a
    /// specified length of bytes.</summary>
    /// <remarks>When the buffer is filled, we call DigestBlock.</remarks>
    private void Append(byte[] input, int inputOffset, int inputLength)
    {
        int inputBlockCount = 0;
        int requiredBufferSpace = 0;

        // The sum is widened to long so that a large offset plus length cannot overflow and slip
        // past the bounds check.
        if (inputOffset < 0 || inputLength < 0 || (long)inputOffset + (long)inputLength > input.Length)
            throw new ArgumentOutOfRangeException();

        int bufferOffset = (int)(count % (long)BLOCK_SIZE_BYTES);
        // The count is advanced up front, and bufferOffset keeps the old remainder for the copies
        // below.
        count += inputLength;
        requiredBufferSpace = BLOCK_SIZE_BYTES - bufferOffset;

        // For example, with 10 bytes already buffered and 100 new bytes, the first 54 bytes
        // complete the buffer and are digested.
        if (inputLength >= requiredBufferSpace)
        {
            Array.Copy(input, inputOffset + inputBlockCount,
                    buffer, bufferOffset, requiredBufferSpace);
            DigestBlock(ref buffer, 0);

            // Whole 64-byte blocks are digested straight from the input without copying. With 46
            // of the 100 bytes left, the loop does not run, since 54 + 63 is not below 100.
            for (inputBlockCount = requiredBufferSpace; inputBlockCount + BLOCK_SIZE_BYTES - 1 < inputLength; inputBlockCount += BLOCK_SIZE_BYTES)
            {
                DigestBlock(ref input, inputOffset + inputBlockCount);
            }

            bufferOffset = 0;
        }

        // The remaining tail, 46 bytes in that example, goes to the start of the buffer, and the
        // count of 110 modulo 64 is also 46.
        if (inputBlockCount < inputLength)
        {
            Array.Copy(input, inputOffset + inputBlockCount,
                    buffer, bufferOffset, inputLength - inputBlockCount);
        }
    }

    /// <summary>Pads the message with the sentinel bit and its length in bits,
    /// returns the digest and starts over.</summary>
    /// <returns>A full message digest, 16 bytes.</returns>
    private byte[] FinalizeHash()
    {
        byte[] temp = null;
        // j is how many bytes sit in the unfinished block.
        int j = (int)(count % BLOCK_SIZE_BYTES);
        int padding;

        // With j = 10, padding is 46 and the 54 extra bytes end exactly at 64. With j = 60, there
        // is no room for the length, so padding is 60 and the message ends at 128.
        if (j < (BLOCK_SIZE_BYTES - 8))
        {
            padding = 56 - j;
        }
        else
        {
            padding = (BLOCK_SIZE_BYTES + 56) - j;
        }

        /* Pack the original message size, in bits, into the final 8 bytes of
         * the padding array. */
        temp = new byte[padding + 8];
        // The first padding byte sets the single 1 bit that follows the message. The rest stays
        // zero until the length field.
        temp[0] = 0x80;
        for (int i = 0; i < 8; i++)
        {
            // The bit length is taken from count before the padding is appended, and it is stored
            // least significant byte first.
            temp[padding + i] = (byte)(count * 8 >> i * 8);
        }

        // The padding always finishes on a block boundary, so Append digests everything and leaves
        // nothing in the buffer.
        Append(temp, 0, temp.Length);

        byte[] array = new byte[16];
        for (int i = 0; i < 4; i++)
        {
            for (int f = 0; f < 4; f++)
            {
                // Each state word is written out in little-endian byte order, starting with
                // state[0].
                array[i * 4 + f] = (byte)(state[i] >> (f * 8));
            }
        }

        /* Start over.  Output our final state. */
        Initialize();
        return array;
    }

    internal byte[] ComputeStringHash(String o)
    {
        byte[] buf = Encoding.UTF8.GetBytes(o);

        // A separate instance does the work, so the fields of the instance this method is called
        // on are left untouched.
        Md4Hasher state = new Md4Hasher();
        state.Append(buf, 0, buf.Length);

        return state.FinalizeHash();
    }

    internal byte[] ComputeHash(byte[] o)
    {
        Md4Hasher state = new Md4Hasher();
        state.Append(o, 0, o.Length);

        return state.FinalizeHash();
    }

    internal byte[] ComputeByteHash(byte o)
    {
        Md4Hasher state = new Md4Hasher();
        state.Append(o);

        return state.FinalizeHash();
    }

    private void DigestBlock(ref byte[] input, int inputOffset)
    {
        unchecked
        {
            /* Transfer our byte array into an array of unsigned integers. */
            for (int eB = 0; eB < 16; eB++)
            {
                // Reads the 64 bytes as sixteen little-endian 32-bit words. The ref parameter is
                // only read, and the offset changes only as a local copy.
                expandedBuffer[eB] = (uint)((input[inputOffset++] & 0xFF) |
                                            ((input[inputOffset++] & 0xFF) << 8) |
                                            ((input[inputOffset++] & 0xFF) << 16) |
                                            ((input[inputOffset++] & 0xFF) << 24));
            }

            /* State table, aliased as A, B, C, D in the RFC. */
            uint sA = state[0], sB = state[1], sC = state[2], sD = state[3];

            sA = MD4FF(sA, sB, sC, sD, expandedBuffer[0], 3);
            sD = MD4FF(sD, sA, sB, sC, expandedBuffer[1], 7);
            sC = MD4FF(sC, sD, sA, sB, expandedBuffer[2], 11);
            sB = MD4FF(sB, sC, sD, sA, expandedBuffer[3], 19);
            sA = MD4FF(sA, sB, sC, sD, expandedBuffer[4], 3);
            sD = MD4FF(sD, sA, sB, sC, expandedBuffer[5], 7);
            sC = MD4FF(sC, sD, sA, sB, expandedBuffer[6], 11);
            sB = MD4FF(sB, sC, sD, sA, expandedBuffer[7], 19);
            sA = MD4FF(sA, sB, sC, sD, expandedBuffer[8], 3);
            sD = MD4FF(sD, sA, sB, sC, expandedBuffer[9], 7);
            sC = MD4FF(sC, sD, sA, sB, expandedBuffer[10], 11);
            sB = MD4FF(sB, sC, sD, sA, expandedBuffer[11], 19);
            sA = MD4FF(sA, sB, sC, sD, expandedBuffer[12], 3);
            sD = MD4FF(sD, sA, sB, sC, expandedBuffer[13], 7);
            sC = MD4FF(sC, sD, sA, sB, expandedBuffer[14], 11);
            sB = MD4FF(sB, sC, sD, sA, expandedBuffer[15], 19);

            sA = MD4GG(sA, sB, sC, sD, expandedBuffer[0], 3);
            sD = MD4GG(sD, sA, sB, sC, expandedBuffer[4], 5);
            sC = MD4GG(sC, sD, sA, sB, expandedBuffer[8], 9);
            sB = MD4GG(sB, sC, sD, sA, expandedBuffer[12], 13);
            sA = MD4GG(sA, sB, sC, sD, expandedBuffer[1], 3);
            sD = MD4GG(sD, sA, sB, sC, expandedBuffer[5], 5);
            sC = MD4GG(sC, sD, sA, sB, expandedBuffer[9], 9);
            sB = MD4GG(sB, sC, sD, sA, expandedBuffer[13], 13);
            sA = MD4GG(sA, sB, sC, sD, expandedBuffer[2], 3);
            sD = MD4GG(sD, sA, sB, sC, expandedBuffer[6], 5);
            sC = MD4GG(sC, sD, sA, sB, expandedBuffer[10], 9);
            sB = MD4GG(sB, sC, sD, sA, expandedBuffer[14], 13);
            sA = MD4GG(sA, sB, sC, sD, expandedBuffer[3], 3);
            sD = MD4GG(sD, sA, sB, sC, expandedBuffer[7], 5);
            sC = MD4GG(sC, sD, sA, sB, expandedBuffer[11], 9);
            sB = MD4GG(sB, sC, sD, sA, expandedBuffer[15], 13);

            sA = MD4HH(sA, sB, sC, sD, expandedBuffer[0], 3);
            sD = MD4HH(sD, sA, sB, sC, expandedBuffer[8], 9);
            sC = MD4HH(sC, sD, sA, sB, expandedBuffer[4], 11);
            sB = MD4HH(sB, sC, sD, sA, expandedBuffer[12], 15);
            sA = MD4HH(sA, sB, sC, sD, expandedBuffer[2], 3);
            sD = MD4HH(sD, sA, sB, sC, expandedBuffer[10], 9);
            sC = MD4HH(sC, sD, sA, sB, expandedBuffer[6], 11);
            sB = MD4HH(sB, sC, sD, sA, expandedBuffer[14], 15);
            sA = MD4HH(sA, sB, sC, sD, expandedBuffer[1], 3);
            sD = MD4HH(sD, sA, sB, sC, expandedBuffer[9], 9);
            sC = MD4HH(sC, sD, sA, sB, expandedBuffer[5], 11);
            sB = MD4HH(sB, sC, sD, sA, expandedBuffer[13], 15);
            sA = MD4HH(sA, sB, sC, sD, expandedBuffer[3], 3);
            sD = MD4HH(sD, sA, sB, sC, expandedBuffer[11], 9);
            sC = MD4HH(sC, sD, sA, sB, expandedBuffer[7], 11);
            sB = MD4HH(sB, sC, sD, sA, expandedBuffer[15], 15);

            // The block's result is added to the previous state modulo 2^32, as required by the
            // unchecked context.
            state[0] += sA;
            state[1] += sB;
            state[2] += sC;
            state[3] += sD;
        }
    }

    private uint MD4FF(uint eA, uint eB, uint eC, uint eD, uint x, int s)
    {
        // Round 1 chooses bits of eC where eB is set and bits of eD elsewhere, then rotates left
        // by s. Every s used is between 3 and 19, so neither shift reaches 32.
        uint temp = eA + ((eB & eC) | (~eB & eD)) + x;
        return (temp << s) | (temp >> (32 - s));
    }

    private uint MD4GG(uint eA, uint eB, uint eC, uint eD, uint x, int s)
    {
        // Round 2 takes the bitwise majority of eB, eC and eD and adds this round's fixed constant
        // before rotating.
        uint temp = eA + ((eB & (eC | eD)) | (eC & eD)) + x + 1518500249;
        return (temp << s) | (temp >> (32 - s));
    }

    private uint MD4HH(uint eA, uint eB, uint eC, uint eD, uint x, int s)
    {
        // Round 3 XORs the three words together and adds its own fixed constant.
        uint temp = eA + (eB ^ eC ^ eD) + x + 1859775393;
        return (temp << s) | (temp >> (32 - s));
    }
}
