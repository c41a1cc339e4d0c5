namespace Independentsoft.Email.Mime
{
	/// <summary>
	/// Encoded-word form of a header value: Binary is "B" (base64), QuotedPrintable is "Q".
	/// </summary>
	public enum HeaderEncoding
	{
		Binary,
		QuotedPrintable
	}
}
