using System.Security.Cryptography;

/// <summary>
/// MD5 hash base of Md5Hasher (CRAM-MD5 and APOP): hands each call on to the framework's MD5.
/// </summary>
internal class Md5HasherBase
{
    private readonly MD5 md5 = MD5.Create();

    internal byte[] DigestCompute(byte[] data)
    {
        return md5.ComputeHash(data);
    }

    internal int TransformBlock(byte[] input, int offset, int count, byte[] output, int outputOffset)
    {
        return md5.TransformBlock(input, offset, count, output, outputOffset);
    }

    internal byte[] TransformFinalBlock(byte[] input, int offset, int count)
    {
        return md5.TransformFinalBlock(input, offset, count);
    }

    internal byte[] Hash
    {
        get { return md5.Hash; }
    }
}
