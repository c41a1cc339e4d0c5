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
    internal NumericProvider LiteralTree;
    internal NumericProvider DistanceTree;
}

/// <summary>
/// A node of a decoding tree: a leaf holds its symbol, an inner node its 0 (Left) and 1 (Right) branches.
/// </summary>
internal class NumericProvider
{
    internal bool IsLeaf;
    internal int Symbol;
    internal NumericProvider Left;
    internal NumericProvider Right;
}

internal class IntList : List<int>
{
}
