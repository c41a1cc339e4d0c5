namespace Independentsoft.Email.Imap
{
	public enum FolderStatusDataItem
	{
		Messages,
		Recent,
		NextUID,
		ValidityUID
	}
}
