using System;

namespace Independentsoft.Email.Mime
{
	/// <summary>
	/// A display name and address pair, parsed from and written as header text.
	/// </summary>
	public class Mailbox
	{
		private string emailAddress;

		private string name;

		public Mailbox()
		{
		}

		public Mailbox(string emailAddress, string name)
		{
			this.emailAddress = emailAddress;
			this.name = name;
		}

		public Mailbox(string mailbox)
		{
			ParseMailbox(mailbox);
		}

		internal void ParseMailbox(string value)
		{
			if (value == null)
			{
				return;
			}
			value = value.Trim();
			// The marker from the resource table becomes "@".
			value = value.Replace(ResourceStringLoader.LookupString(16988), "@");
			int num = value.LastIndexOf('<');
			int num2 = value.LastIndexOf('>');
			string text = null;
			string text2 = null;
			// "Name <addr>" form: text before the last '<' is the name and text inside the
			// brackets is the address. Without brackets the whole value is the address.
			if (num > -1 && num2 > num)
			{
				text2 = value.Substring(0, num);
				text = value.Substring(num + 1, num2 - num - 1);
			}
			else
			{
				text = value;
			}
			if (text2 != null)
			{
				// Strips spaces and quotes around the name, so "\"Ann\" " becomes "Ann".
				text2 = text2.Trim(' ', '"');
			}
			emailAddress = text;
			name = text2;
		}

		public override string ToString()
		{
			string text = null;
			string text2 = null;
			if (name != null && name.Length > 0)
			{
				text = "\"" + name.Trim() + "\" ";
			}
			if (emailAddress != null && emailAddress.Length > 0)
			{
				text2 = "<" + emailAddress.Trim() + ">";
			}
			// Without a name only "<addr>" is returned; if both are empty the result is null.
			if (text == null)
			{
				return text2;
			}
			return text + text2;
		}

		public string Name
		{
			get
			{
				return name;
			}
			set
			{
				name = value;
			}
		}

		public string EmailAddress
		{
			get
			{
				return emailAddress;
			}
			set
			{
				emailAddress = value;
			}
		}
	}
}
