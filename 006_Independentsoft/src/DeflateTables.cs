/*
 * Builds the constant tables a DEFLATE encoder and decoder share: the fixed literal/length and
 * distance codes, the order in which code-length code lengths are sent, and the base values and
 * extra-bit counts for length and distance symbols. The static constructor fills all of these
 * once, before any method runs. Callers use the rest of the class to turn symbol frequencies into
 * length-limited code lengths, to turn those lengths into canonical codes, and to turn codes into
 * a bit trie for decoding. It also maps match lengths and distances to symbols plus extra bits,
 * run-length encodes code-length arrays, and estimates block cost in bits.
 */
using System;

internal sealed class DeflateTables
{
    /// <summary>
    /// Fixed literal/length code for all 288 symbols; the static constructor fills it and it is not
    /// rebuilt afterwards.
    /// </summary>
    internal static CodeEntry[] FixedLiteralCodes;
    internal static CodeEntry[] FixedDistanceCodes;
    /// <summary>
    /// Decoding tries for the fixed codes, built from the two fixed code arrays once they are
    /// filled.
    /// </summary>
    internal static BlockTrees FixedTrees;
    internal static readonly int[] CodeLengthOrder;
    internal static readonly int[] LengthBases;
    internal static readonly int[] LengthExtraBits;
    internal static readonly int[] DistanceBases;
    internal static readonly int[] DistanceExtraBits;
    static DeflateTables()
    {
        // The DEFLATE fixed code uses four ranges: 0–143 get 8-bit codes from 48, 144–255 get
        // 9-bit codes from 400, 256–279 get 7-bit codes from 0, and 280–287 get 8-bit codes from
        // 192. For example, symbol 150 gets code 406 with length 9.
        FixedLiteralCodes = new CodeEntry[288];
        FixedDistanceCodes = new CodeEntry[32];

        for (int symbol = 0; symbol <= 143; symbol++)
        {
            FixedLiteralCodes[symbol].Value = 48 + symbol;
            FixedLiteralCodes[symbol].Length = 8;
        }
        for (int symbol = 144; symbol <= 255; symbol++)
        {
            FixedLiteralCodes[symbol].Value = 400 + symbol - 144;
            FixedLiteralCodes[symbol].Length = 9;
        }
        for (int symbol = 256; symbol <= 279; symbol++)
        {
            FixedLiteralCodes[symbol].Value = 0 + symbol - 256;
            FixedLiteralCodes[symbol].Length = 7;
        }
        for (int symbol = 280; symbol <= 287; symbol++)
        {
            FixedLiteralCodes[symbol].Value = 192 + symbol - 280;
            FixedLiteralCodes[symbol].Length = 8;
        }
        for (int symbol = 0; symbol <= 31; symbol++)
        {
            FixedDistanceCodes[symbol].Value = symbol;
            FixedDistanceCodes[symbol].Length = 5;
        }
        FixedTrees = BuildBlockTrees(FixedLiteralCodes, FixedDistanceCodes);
        CodeLengthOrder = new int[] { 16, 17, 18, 0, 8, 7, 9, 6, 10, 5, 11, 4, 12, 3, 13, 2, 14, 1, 15 };
        // Index i is literal/length symbol 257+i. A symbol's match length is LengthBases[i] plus
        // the value of its LengthExtraBits[i] extra bits.
        LengthBases = new int[29];
        LengthBases[0] = 3;
        LengthBases[1] = 4;
        LengthBases[2] = 5;
        LengthBases[3] = 6;
        LengthBases[4] = 7;
        LengthBases[5] = 8;
        LengthBases[6] = 9;
        LengthBases[7] = 10;
        LengthBases[8] = 11;
        LengthBases[9] = 13;
        LengthBases[10] = 15;
        LengthBases[11] = 17;
        LengthBases[12] = 19;
        LengthBases[13] = 23;
        LengthBases[14] = 27;
        LengthBases[15] = 31;
        LengthBases[16] = 35;
        LengthBases[17] = 43;
        LengthBases[18] = 51;
        LengthBases[19] = 59;
        LengthBases[20] = 67;
        LengthBases[21] = 83;
        LengthBases[22] = 99;
        LengthBases[23] = 115;
        LengthBases[24] = 131;
        LengthBases[25] = 163;
        LengthBases[26] = 195;
        LengthBases[27] = 227;
        LengthBases[28] = 258;
        // Indices 0–7 and 28 keep 0 extra bits. The counter rises on every multiple of four, so
        // 8–11 get 1 bit, 12–15 get 2, and so on up to 24–27 with 5. Symbol 285, with base 258,
        // needs no extra bits.
        LengthExtraBits = new int[29];
        int lengthExtra = 0;
        for (int index = 8; index < 28; index++)
        {
            if (index % 4 == 0)
            {
                lengthExtra++;
            }
            LengthExtraBits[index] = lengthExtra;
        }
        DistanceBases = new int[30];
        DistanceBases[0] = 1;
        DistanceBases[1] = 2;
        DistanceBases[2] = 3;
        DistanceBases[3] = 4;
        DistanceBases[4] = 5;
        DistanceBases[5] = 7;
        DistanceBases[6] = 9;
        DistanceBases[7] = 13;
        DistanceBases[8] = 17;
        DistanceBases[9] = 25;
        DistanceBases[10] = 33;
        DistanceBases[11] = 49;
        DistanceBases[12] = 65;
        DistanceBases[13] = 97;
        DistanceBases[14] = 129;
        DistanceBases[15] = 193;
        DistanceBases[16] = 257;
        DistanceBases[17] = 385;
        DistanceBases[18] = 513;
        DistanceBases[19] = 769;
        DistanceBases[20] = 1025;
        DistanceBases[21] = 1537;
        DistanceBases[22] = 2049;
        DistanceBases[23] = 3073;
        DistanceBases[24] = 4097;
        DistanceBases[25] = 6145;
        DistanceBases[26] = 8193;
        DistanceBases[27] = 12289;
        DistanceBases[28] = 16385;
        DistanceBases[29] = 24577;
        // Indices 0–3 get 0 extra bits, then each pair adds one: 4–5 get 1, 6–7 get 2, up to 28–29
        // with 13.
        DistanceExtraBits = new int[30];
        int distanceExtra = 0;
        for (int index = 4; index < 30; index++)
        {
            if (index % 2 == 0)
            {
                distanceExtra++;
            }
            DistanceExtraBits[index] = distanceExtra;
        }
    }

    /// <summary>
    /// Computes the sum of frequency times code length, the bit cost of the symbols without extra
    /// bits. It reads lengths up to frequencies.Length, so lengths must be at least that long.
    /// </summary>
    internal static int DotProductCost(int[] frequencies, int[] lengths)
    {
        int cost = 0;
        for (int i = 0; i < frequencies.Length; i++)
        {
            cost += frequencies[i] * lengths[i];
        }
        return cost;
    }

    /// <summary>
    /// Computes the same symbol cost using the fixed code lengths, so the arrays may hold at most
    /// 288 and 32 entries.
    /// </summary>
    internal static int ComputeFixedCost(int[] literalFrequencies, int[] distanceFrequencies)
    {
        int cost = 0;
        for (int i = 0; i < literalFrequencies.Length; i++)
        {
            cost += literalFrequencies[i] * FixedLiteralCodes[i].Length;
        }
        for (int i = 0; i < distanceFrequencies.Length; i++)
        {
            cost += distanceFrequencies[i] * FixedDistanceCodes[i].Length;
        }
        return cost;
    }

    /// <summary>
    /// Copies lengths into fresh entries and gives them canonical code values, so the result lines
    /// up with lengths index for index.
    /// </summary>
    internal static CodeEntry[] ToCodeEntries(int[] lengths)
    {
        CodeEntry[] entries = new CodeEntry[lengths.Length];
        for (int i = 0; i < lengths.Length; i++)
        {
            entries[i].Length = lengths[i];
        }
        AssignCanonicalCodes(entries);
        return entries;
    }

    /// <summary>
    /// Expects at least one entry, since entries[0] is read first. Codes of each length are
    /// numbered in a row in symbol order. The first code of each length is the previous first code
    /// plus the previous count, shifted left one bit. Example: lengths {2,1,3,3} give next codes 0,
    /// 2 and 6 for lengths 1, 2 and 3, so the codes are 2, 0, 6 and 7.
    /// </summary>
    internal static void AssignCanonicalCodes(CodeEntry[] entries)
    {
        int maxLength = entries[0].Length;
        for (int i = 1; i < entries.Length; i++)
        {
            if (maxLength < entries[i].Length)
            {
                maxLength = entries[i].Length;
            }
        }
        int[] lengthCounts = new int[maxLength + 1];
        for (int i = 0; i < entries.Length; i++)
        {
            lengthCounts[entries[i].Length]++;
        }
        int[] nextCodes = new int[maxLength + 1];
        int code = 0;
        // Zero-length symbols get no code, so they must not push later codes along.
        lengthCounts[0] = 0;
        for (int bits = 1; bits <= maxLength; bits++)
        {
            // Addition binds tighter than shift, so this computes (code + count) << 1.
            code = code + lengthCounts[bits - 1] << 1;
            nextCodes[bits] = code;
        }
        for (int i = 0; i < entries.Length; i++)
        {
            int length = entries[i].Length;
            if (length != 0)
            {
                entries[i].Value = nextCodes[length];
                nextCodes[length]++;
            }
        }
    }

    internal static BlockTrees BuildBlockTrees(CodeEntry[] literalCodes, CodeEntry[] distanceCodes)
    {
        return new BlockTrees()
        {
            LiteralTree = BuildTree(literalCodes),
            DistanceTree = BuildTree(distanceCodes)
        };
    }

    /// <summary>
    /// Drops zero-length symbols and builds a trie from the rest, starting at the root with an
    /// empty prefix and depth 0.
    /// </summary>
    internal static HuffmanNode BuildTree(CodeEntry[] codes)
    {
        TreeEntry[] entries = new TreeEntry[codes.Length];
        int count = 0;
        for (int i = 0; i < codes.Length; i++)
        {
            if (codes[i].Length <= 0)
            {
                continue;
            }
            TreeEntry entry = default(TreeEntry);
            entry.Code = codes[i];
            entry.NodeIndex = (ushort)i;
            entries[count++] = entry;
        }
        return BuildNode(entries, count, 0, 0);
    }

    /// <summary>
    /// Splits the entries by the next code bit, reading from the most significant bit down. Zeros
    /// go to Left and ones go to Right. A node becomes a leaf when an entry's length equals the
    /// depth and its value equals the prefix. Once a node is a leaf, its children are not built. A
    /// branch with no entries stays null.
    /// </summary>
    private static HuffmanNode BuildNode(TreeEntry[] entries, int count, int prefix, int depth)
    {
        TreeEntry[] zeroEntries = new TreeEntry[count];
        TreeEntry[] oneEntries = new TreeEntry[count];
        HuffmanNode node = new HuffmanNode();
        node.IsLeaf = false;
        int zeroCount = 0;
        int oneCount = 0;
        for (int i = 0; i < count; i++)
        {
            TreeEntry entry = entries[i];
            if (entry.Code.Length == depth && entry.Code.Value == prefix)
            {
                node.IsLeaf = true;
                node.Symbol = entry.NodeIndex;
            }
            else if ((entry.Code.Value >> entry.Code.Length - depth - 1 & 1) != 0)
            {
                oneEntries[oneCount++] = entry;
            }
            else
            {
                zeroEntries[zeroCount++] = entry;
            }
        }
        if (!node.IsLeaf)
        {
            if (zeroCount > 0)
            {
                node.Left = BuildNode(zeroEntries, zeroCount, prefix << 1, depth + 1);
            }
            if (oneCount > 0)
            {
                node.Right = BuildNode(oneEntries, oneCount, prefix << 1 | 1, depth + 1);
            }
        }
        return node;
    }

    /// <summary>
    /// Expects a length symbol from 257 to 285 and returns its base length and extra-bit count.
    /// </summary>
    internal static void GetLengthBaseAndExtra(int symbol, out int baseLength, out int extraBits)
    {
        baseLength = LengthBases[symbol - 257];
        extraBits = LengthExtraBits[symbol - 257];
    }

    /// <summary>
    /// An exact match in BinarySearch gives the index. Otherwise the complement points to the next
    /// larger base, so one less is the largest base not above length. Example: length 12 lies
    /// between 11 (index 8) and 13, so the symbol is 265 with extra value 1 in 1 bit.
    /// </summary>
    internal static void GetLengthSymbol(int length, out int symbol, out int extraValue, out int extraBits)
    {
        int index = Array.BinarySearch<int>(LengthBases, length);
        if (index < 0)
        {
            index = ~index - 1;
        }
        symbol = index + 257;
        extraValue = length - LengthBases[index];
        extraBits = LengthExtraBits[index];
    }

    /// <summary>
    /// Works the same way on distance bases. Example: distance 10 lies between 9 (index 6) and 13,
    /// so the symbol is 6 with extra value 1 in DistanceExtraBits[6] = 2 bits.
    /// </summary>
    internal static void GetDistanceSymbol(int distance, out int symbol, out int extraValue, out int extraBits)
    {
        int index = Array.BinarySearch<int>(DistanceBases, distance);
        if (index < 0)
        {
            index = ~index - 1;
        }
        symbol = index;
        extraValue = distance - DistanceBases[index];
        extraBits = DistanceExtraBits[index];
    }

    internal static int[] BuildLimitedLengths(int[] frequencies, int maxBits)
    {
        return HuffmanLengthBuilder.ComputeHuffmanLengths(frequencies, maxBits);
    }

    /// <summary>
    /// Code lengths capped at 15 bits.
    /// </summary>
    internal static int[] BuildLengths(int[] frequencies)
    {
        return HuffmanLengthBuilder.ComputeHuffmanLengths(frequencies, 15);
    }

    /// <summary>
    /// Returns the extra bits after repeat symbols 16, 17 and 18; every other symbol gets 0.
    /// </summary>
    internal static int GetCodeLengthSymbolBits(int symbol)
    {
        switch (symbol)
        {
            case 16:
            {
                return 2;
            }
            case 17:
            {
                return 3;
            }
            case 18:
            {
                return 7;
            }
        }
        return 0;
    }

    /// <summary>
    /// Output mixes symbols and their extra values: each 16, 17 or 18 is followed directly by its
    /// count minus the minimum.
    /// </summary>
    internal static int[] RunLengthEncodeLengths(int[] lengths, int offset, int count)
    {
        IntList output = new IntList();
        int position = 0;
        while (position < count)
        {
            int value = lengths[offset + position];
            if (value == 0)
            {
                // A zero run takes up to 138 entries. Runs of 1–2 are written as plain zeros, 3–10
                // as 17 with run-3, and 11–138 as 18 with run-11. Example: twenty zeros become 18,
                // 9.
                int run = 0;
                do
                {
                    run++;
                }
                while (position + run < count && run < 138 && lengths[offset + position + run] == 0);
                if (run < 3)
                {
                    if (run >= 1)
                    {
                        output.Add(0);
                    }
                    if (run >= 2)
                    {
                        output.Add(0);
                    }
                }
                else if (run < 11)
                {
                    output.Add(17);
                    output.Add(run - 3);
                }
                else
                {
                    output.Add(18);
                    output.Add(run - 11);
                }
                position += run;
            }
            else
            {
                // A nonzero length is written once, then up to six more copies become 16 with
                // repeat-3. When there are fewer than three copies, they are not consumed and are
                // handled on later passes. Example: 5,5,5,5,5 becomes 5, 16, 1.
                position++;
                output.Add(value);
                int repeat = 0;
                while (position + repeat < count && repeat < 6 && lengths[offset + position + repeat] == value)
                {
                    repeat++;
                }
                if (repeat >= 3)
                {
                    output.Add(16);
                    output.Add(repeat - 3);
                    position += repeat;
                }
            }
        }
        return output.ToArray();
    }

    private sealed class HuffmanLengthBuilder
    {
        /// <summary>
        /// Sorts the frequencies ascending and keeps the original indices in order. Only nonzero
        /// frequencies get lengths, and these are written back to their original positions. Every
        /// zero frequency keeps length 0.
        /// </summary>
        internal static int[] ComputeHuffmanLengths(int[] frequencies, int maxBits)
        {
            int[] order = new int[frequencies.Length];
            int[] sorted = new int[frequencies.Length];
            for (int i = 0; i < order.Length; i++)
            {
                order[i] = i;
            }
            Array.Copy(frequencies, sorted, frequencies.Length);
            Array.Sort<int, int>(sorted, order);
            int firstUsed = 0;
            while (firstUsed < sorted.Length && sorted[firstUsed] == 0)
            {
                firstUsed++;
            }
            int[] used = new int[sorted.Length - firstUsed];
            Array.Copy(sorted, firstUsed, used, 0, used.Length);
            int[] usedLengths;
            if (used.Length == 0)
            {
                usedLengths = new int[0];
            }
            else if (used.Length == 1)
            {
                usedLengths = new int[] { 1 };
            }
            else
            {
                usedLengths = PackageMerge(used, maxBits);
            }
            int[] result = new int[frequencies.Length];
            for (int i = 0; i < usedLengths.Length; i++)
            {
                result[order[i + firstUsed]] = usedLengths[i];
            }
            return result;
        }

        /// <summary>
        /// Package-merge over ascending weights. Each level pairs neighbouring items into packages
        /// and merges them with the leaves, and an odd last item is dropped. The backward pass
        /// starts with n-1 packages needed at the top level and scans the first 2·needed items. An
        /// item equal to the next unclaimed weight adds a bit to that leaf, and every other item
        /// counts as a package needed one level down. Example: weights {1,1,2} with maxBits 2 give
        /// lengths {2,2,1}.
        /// </summary>
        private static int[] PackageMerge(int[] weights, int maxBits)
        {
            int leafCount = weights.Length;
            int[][] levels = new int[maxBits][];
            levels[0] = weights;
            int[] packages = new int[weights.Length / 2];
            for (int i = 0; i < packages.Length; i++)
            {
                packages[i] = weights[i * 2] + weights[i * 2 + 1];
            }
            for (int level = 1; level < maxBits; level++)
            {
                int[] merged = Merge(packages, weights);
                levels[level] = merged;
                packages = new int[merged.Length / 2];
                for (int i = 0; i < packages.Length; i++)
                {
                    packages[i] = merged[i * 2] + merged[i * 2 + 1];
                }
            }
            int[] lengths = new int[leafCount];
            int needed = leafCount - 1;
            for (int level = maxBits - 1; level >= 0; level--)
            {
                int[] items = levels[level];
                int packageCount = 0;
                // The leaf cursor restarts at each level because the leaves are merged into every
                // level in the same ascending order.
                int leaf = 0;
                for (int i = 0; i < needed * 2; i++)
                {
                    if (leaf < weights.Length && weights[leaf] == items[i])
                    {
                        lengths[leaf]++;
                        leaf++;
                    }
                    else
                    {
                        packageCount++;
                    }
                }
                needed = packageCount;
            }
            return lengths;
        }

        /// <summary>
        /// Stable ascending merge. On ties the item from second, the leaf, goes before the package
        /// from first, which the backward pass in PackageMerge counts on.
        /// </summary>
        private static int[] Merge(int[] first, int[] second)
        {
            int[] merged = new int[first.Length + second.Length];
            int firstIndex = 0;
            int secondIndex = 0;
            int mergedIndex = 0;
            while (firstIndex < first.Length && secondIndex < second.Length)
            {
                if (first[firstIndex] >= second[secondIndex])
                {
                    merged[mergedIndex++] = second[secondIndex++];
                }
                else
                {
                    merged[mergedIndex++] = first[firstIndex++];
                }
            }
            while (firstIndex < first.Length)
            {
                merged[mergedIndex++] = first[firstIndex++];
            }
            while (secondIndex < second.Length)
            {
                merged[mergedIndex++] = second[secondIndex++];
            }
            return merged;
        }
    }

    /// <summary>
    /// Pairs a code with its symbol index so the symbol survives the splitting in BuildNode.
    /// </summary>
    private struct TreeEntry
    {
        internal CodeEntry Code;

        internal ushort NodeIndex;
    }
}
