using System;
using System.Resources;

internal class Pop3Response
{
    private string code;
    private string message;

    internal Pop3Response(string response)
    {
        string prefixedCode = default;
        string replacement = default;
        // Assumes the reply holds at least four characters: three for the code and one separator
        // before the text; a shorter reply throws ArgumentOutOfRangeException.
        code = response.Substring(0, 3);

        message = response.Substring(4);

        prefixedCode = ResourceStringLoader.LookupString(17420) + code + ResourceStringLoader.LookupString(20173);
        replacement = ResourceStringLoader.LookupString(17420);
        // Continuation lines may repeat the code; each repeated prefix is reduced so only the
        // message text remains.
        message = message.Replace(prefixedCode, replacement);

        message = message.Replace(ResourceStringLoader.LookupString(17420) + code + ResourceStringLoader.LookupString(18154), ResourceStringLoader.LookupString(17420));

        message = message.Trim();
    }

    internal string StatusCode => code;

    internal string StatusMessage => message;
}
