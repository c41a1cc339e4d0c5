/*
 * Exception type that passes a message string to ApplicationException and adds nothing more.
 */
using System;

namespace Independentsoft.Email.Imap
{
	public class ImapException : ApplicationException
	{
		public ImapException(string message) : base(message)
		{
		}
	}
}
