/// <summary>
/// Adds only an internal parameterless constructor; all other behavior comes from Md5HasherBase.
/// </summary>
internal class Md5Hasher : Md5HasherBase
{
    internal Md5Hasher()
    {
    }
}
