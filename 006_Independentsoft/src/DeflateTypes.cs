using System.Collections.Generic;

/// <summary>
/// A Huffman code: its bits in Value, their count in Length (0 for an unused symbol).
/// </summary>
internal struct CodeEntry
{
    internal int Value;
    internal int Length;
}

internal class BlockTrees
{
    internal HuffmanNode LiteralTree;
    internal HuffmanNode DistanceTree;
}

/// <summary>
/// A node of a decoding tree: a leaf holds its symbol, an inner node its 0 (Left) and 1 (Right) branches.
/// </summary>
internal class HuffmanNode
{
    internal bool IsLeaf;
    internal int Symbol;
    internal HuffmanNode Left;
    internal HuffmanNode Right;
}

internal class IntList : List<int>
{
}
