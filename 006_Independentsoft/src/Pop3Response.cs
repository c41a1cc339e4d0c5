/*
 * Splits a server reply into a three-character status code and a trimmed message, both read-only
 * afterwards.
 */
using System;
using System.Resources;

internal class Pop3Response
{
    private string code;
    private string message;

    internal Pop3Response(string response)
    {
        code = response.Substring(0, 3);

        // Skips the fourth character as a separator; replies shorter than four characters make
        // Substring throw.
        message = response.Substring(4);

        message = message.Replace(ResourceStringLoader.LookupString(17420) + code + ResourceStringLoader.LookupString(20173), ResourceStringLoader.LookupString(17420));

        message = message.Replace(ResourceStringLoader.LookupString(17420) + code + ResourceStringLoader.LookupString(18154), ResourceStringLoader.LookupString(17420));

        message = message.Trim();
    }

    internal string StatusCode => code;

    internal string StatusMessage => message;
}
