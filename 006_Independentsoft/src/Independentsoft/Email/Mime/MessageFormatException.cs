/*
 * Declares an Exception subclass whose three constructors only forward their arguments to the base
 * Exception constructors.
 */
using System;

namespace Independentsoft.Email.Mime
{
	public class MessageFormatException : Exception
	{
		public MessageFormatException()
			: base()
		{
		}

		public MessageFormatException(string message)
			: base(message)
		{
		}

		public MessageFormatException(string message, Exception innerException)
			: base(message, innerException)
		{
		}
	}
}
