/*
 * Holds the envelope data of one message in internal fields, which code in this assembly fills and
 * which public getters expose read-only. Each of the six address lists starts as an empty list, so
 * a getter returns an empty list rather than null when nothing was added. ParseMailboxList turns
 * the text of one address, made of four fields that are each a quoted string or NIL (display name,
 * route, mailbox name, host), into a list holding at most one Mailbox.
 */
using System;
using System.Collections.Generic;
using Independentsoft.Email.Mime;

namespace Independentsoft.Email.Imap
{
	public class Envelope
	{
		internal DateTime SentDate;
		internal string SubjectText;
		internal IList<Mailbox> FromList = new List<Mailbox>();
		internal IList<Mailbox> SenderList = new List<Mailbox>();
		internal IList<Mailbox> ReplyToList = new List<Mailbox>();
		internal IList<Mailbox> ToList = new List<Mailbox>();
		internal IList<Mailbox> CcList = new List<Mailbox>();
		internal IList<Mailbox> BccList = new List<Mailbox>();
		internal string InReplyToText;
		internal string MessageIdText;
		internal int UniqueIdValue;

		public Envelope()
		{

		}

		internal static IList<Mailbox> ParseMailboxList(string inputString)
		{
			string displayName = null;
			string route = null;
			string mailboxName = null;
			string host = null;

			int index = 0;
			int endIndex = 0;

			inputString = inputString.Trim();

			if (inputString.StartsWith("NIL"))
			{
				// Drops the three letters of NIL and the one separator character after them.
				inputString = inputString.Substring(4);
			}
			else
			{
				index = inputString.IndexOf('"');
				endIndex = inputString.IndexOf('"', index + 1);
				if(endIndex > index)
				{
					displayName = inputString.Substring(index + 1, endIndex - 1 - index);
					// Cuts the value's length plus its two quotes from the start of the string, so
					// this relies on the opening quote being the first character.
					inputString = inputString.Substring(displayName.Length + 2);
				}
			}

			if (displayName != null)
			{
				displayName = displayName.Trim();
				// A quoted "NIL" counts as no display name.
				if (displayName == "NIL")
				{
					displayName = null;
				}
			}

			inputString = inputString.Trim();
			if (inputString.StartsWith("NIL"))
			{
				inputString = inputString.Substring(4);
			}
			else
			{
				index = inputString.IndexOf('"');
				endIndex = inputString.IndexOf('"', index + 1);
				if(endIndex > index)
				{
					route = inputString.Substring(index + 1, endIndex - 1 - index);
					// The route is read only so that it can be cut off; it is not used in the
					// address.
					inputString = inputString.Substring(route.Length + 2);
				}
			}

			if ((inputString.StartsWith("NIL")))
			{
				inputString = inputString.Substring(4);
			}
			else
			{
				index = inputString.IndexOf('"');
				endIndex = inputString.IndexOf('"', index + 1);
				if (endIndex > index)
				{
					mailboxName = inputString.Substring(index + 1, endIndex - 1 - index);
					inputString = inputString.Substring(mailboxName.Length + 2);
				}
			}

			// The host is the last field, so the string is not shortened after it.
			if (!inputString.StartsWith("NIL"))
			{
				index = inputString.IndexOf('"');
				endIndex = inputString.IndexOf('"', index + 1);
				if (endIndex > index)
				{
					host = inputString.Substring(index + 1, endIndex - 1 - index);
				}
			}

			string addressString = null;
			Mailbox mailbox = null;
			// Without both a mailbox name and a host, as in a group marker, there is no address.
			if (mailboxName != null && host != null)
			{
				addressString = mailboxName + "@" + host;
				mailbox = new Mailbox(addressString, displayName);
				
			}

			IList<Mailbox> mailboxes = new List<Mailbox>();

			if (mailbox != null)
			{
				mailboxes.Add(mailbox);
			}

			return mailboxes;
		}

		public DateTime Date
		{
			get { return this.SentDate; }
		}

		public string Subject
		{
			get { return this.SubjectText; }
		}

		/// <summary>
		/// Returns the stored list itself, so changes made by a caller show up in the envelope.
		/// </summary>
		public IList<Mailbox> From
		{
			get { return this.FromList; }
		}

		public IList<Mailbox> Sender
		{
			get { return this.SenderList; }
		}

		public IList<Mailbox> ReplyTo
		{
			get { return this.ReplyToList; }
		}

		public IList<Mailbox> To
		{
			get { return this.ToList; }
		}

		public IList<Mailbox> Cc
		{
			get { return this.CcList; }
		}

		public IList<Mailbox> Bcc
		{
			get { return this.BccList; }
		}

		public string InReplyTo
		{
			get { return this.InReplyToText; }
		}

		public string MessageID
		{
			get { return this.MessageIdText; }
		}

		public int UniqueID
		{
			get { return this.UniqueIdValue; }
		}
	}
}
