internal static class Constants
{
    internal const string CRLF = "\r\n";
}

/// <summary>
/// Separators of header values such as <c>text/plain; charset="utf-8"</c>.
/// </summary>
internal static class EmailConst
{
    internal const string Quotation = "\"";
    internal const string SemiColon = ";";
    internal const string Sign = "=";
    internal const string Slash = "/";
    internal const string Space = " ";
    internal const string Charset = "charset";
}
