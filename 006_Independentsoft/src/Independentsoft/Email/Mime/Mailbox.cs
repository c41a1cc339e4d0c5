/*
 * Holds an email address and an optional display name. It parses either "Name <address>" or a bare
 * address, and writes back the quoted name followed by the bracketed address.
 */
using System;

namespace Independentsoft.Email.Mime
{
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
			// A null string leaves both fields null.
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
			int openBracket = value.LastIndexOf('<');
			int closeBracket = value.LastIndexOf('>');
			string address = null;
			string displayName = null;
			// "Name <addr>" form: text before the last '<' is the name and text inside the
			// brackets is the address. Without brackets the whole value is the address.
			if (openBracket > -1 && closeBracket > openBracket)
			{
				// Trace for "\"Team\" <x>": openBracket is 7 and closeBracket is 9, so the name
				// text is "\"Team\" " and the address is "x".
				displayName = value.Substring(0, openBracket);
				address = value.Substring(openBracket + 1, closeBracket - openBracket - 1);
			}
			else
			{
				address = value;
			}
			if (displayName != null)
			{
				// Only spaces and double quotes at either end are removed, so "\"Team\" " becomes
				// "Team", and a bare "<x>" yields an empty name rather than null.
				displayName = displayName.Trim(' ', '"');
			}
			emailAddress = address;
			name = displayName;
		}

		public override string ToString()
		{
			string quotedName = null;
			string bracketedAddress = null;
			if (name != null && name.Length > 0)
			{
				quotedName = "\"" + name.Trim() + "\" ";
			}
			if (emailAddress != null && emailAddress.Length > 0)
			{
				bracketedAddress = "<" + emailAddress.Trim() + ">";
			}
			// With no name the result is just the bracketed address, or null when the address is
			// empty too.
			if (quotedName == null)
			{
				return bracketedAddress;
			}
			return quotedName + bracketedAddress;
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
