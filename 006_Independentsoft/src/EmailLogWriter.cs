/// <summary>
/// Declares no members of its own here.
/// </summary>
internal class EmailLogWriter : ConstantProvider
{
    internal EmailLogWriter()
    {
    }
}
