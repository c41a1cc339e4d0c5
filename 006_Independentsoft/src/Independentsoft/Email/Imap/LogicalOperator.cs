namespace Independentsoft.Email.Imap
{
	public enum LogicalOperator
	{
		And,
		Or
	}
}
