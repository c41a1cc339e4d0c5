namespace Independentsoft.Email.Mime
{
	public enum ContentTransferEncoding
	{
		SevenBit,
		EightBit,
		Binary,
		Base64,
		QuotedPrintable
	}
}
