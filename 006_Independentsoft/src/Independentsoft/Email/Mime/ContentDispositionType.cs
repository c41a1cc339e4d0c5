namespace Independentsoft.Email.Mime
{
	public enum ContentDispositionType
	{
		Inline,
		Attachment
	}
}
