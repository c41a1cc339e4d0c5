using System;

/// <summary>
/// The library keeps its strings in a hidden resource table that is not part of this source; every
/// lookup gives an empty string, so the paths that rest on those strings do not work.
/// </summary>
internal static class ResourceStringLoader
{
    internal static string LookupString(int id)
    {
        return String.Empty;
    }
}
