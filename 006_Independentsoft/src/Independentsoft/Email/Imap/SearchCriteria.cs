/*
 * Builds the text of an IMAP SEARCH key list one property assignment at a time. Each setter checks
 * its value, stores it in a backing field for the getter, and appends the matching key to one
 * shared criteria string through Add. Keys therefore appear in the exact order the properties are
 * set, and assigning a property again appends its key a second time. String values pass through
 * CheckValue, the address, body, subject and text keys also pass through Quote, and dates use a
 * fixed English format. ToString returns the built string with its outer spaces trimmed.
 */
using System;
using System.Globalization;

namespace Independentsoft.Email.Imap
{
	public class SearchCriteria
	{
		/// <summary>
		/// Backing fields only feed the getters; the command text comes from criteria alone, so
		/// changing a field never changes the output.
		/// </summary>
		private bool all = false;
		private bool answered = false;
		private string bcc;
		/// <summary>
		/// A date property that was never set reads back as year 1, month 1, day 1, which equals
		/// DateTime.MinValue.
		/// </summary>
		private DateTime before = new DateTime(1, 1, 1);
		private string body;
		private string cc;
		private bool deleted = false;
		private bool draft = false;
		private bool flagged = false;
		private string from;
		private string header;
		private string keyword;
		private int larger;
		private bool isNew = false;
		private bool old = false;
		private DateTime on = new DateTime(1, 1, 1);
		private bool recent = false;
		private bool seen = false;
		private DateTime sentBefore = new DateTime(1, 1, 1);
		private DateTime sentOn = new DateTime(1, 1, 1);
		private DateTime sentSince = new DateTime(1, 1, 1);
		private DateTime since = new DateTime(1, 1, 1);
		private int smaller;
		private string subject;
		private string text;
		private string to;
		private int uid;
		private bool unanswered = false;
		private bool undeleted = false;
		private bool undraft = false;
		private bool unflagged = false;
		private string unkeyword;
		private bool unseen = false;

		/// <summary>
		/// A fixed en-US culture keeps month abbreviations in English whatever the current thread
		/// culture is, so the dd-MMM-yyyy text does not vary by machine.
		/// </summary>
		private CultureInfo cultureInfo = new CultureInfo("en-US");
		/// <summary>
		/// Only grows by appends; nothing removes or reorders a key once it is added.
		/// </summary>
		private string criteria = "";
		/// <summary>
		/// CharSet returns this until a non-empty value is assigned; the default itself is never
		/// added to criteria.
		/// </summary>
		private string charset = "US-ASCII";

		public SearchCriteria()
		{
		}

		/// <summary>
		/// A CR, LF or NUL in a value would end or break the command line, so those values are
		/// rejected before anything is stored or added.
		/// </summary>
		private static void CheckValue(string value)
		{
			// Every caller checks for null and empty first, so value is never null here.
			if (value.IndexOf('\r') >= 0 || value.IndexOf('\n') >= 0 || value.IndexOf('\0') >= 0)
			{
				throw new ArgumentException("Search value must not contain line breaks or null characters.", "value");
			}
		}

		/// <summary>
		/// Gives the value as a quoted string, so that a value with spaces stays one argument.
		/// </summary>
		private static string Quote(string value)
		{
			// Backslashes are doubled before quotes are escaped; in the other order the backslash
			// added for a quote would itself be doubled. For a"b\c the result is "a\"b\\c".
			return "\"" + value.Replace("\\", "\\\\").Replace("\"", "\\\"") + "\"";
		}

        /// <summary>
        /// Appends the key, a parenthesised group too, after everything collected so far.
        /// </summary>
        public void Add(string searchKey)
        {
            // The trailing space separates this key from the next. Setters that already end their
            // key with a space leave two spaces inside the string: From = "a b" then Seen = true
            // gives FROM "a b"  SEEN, because ToString trims only the ends.
            criteria += searchKey + " ";
        }

        /// <summary>
        /// Appends a separator between the keys added before and after the call; an operator other
        /// than And or Or appends nothing.
        /// </summary>
        public void Add(LogicalOperator logicalOperator)
        {
            // And adds only a space, since IMAP search combines keys listed side by side as AND.
            if (logicalOperator == LogicalOperator.And)
            {
                criteria += " ";
                return;
            }

            if (logicalOperator == LogicalOperator.Or)
            {
                // " OR " is placed between the keys already added and whatever is added next.
                criteria += " OR ";
            }
        }

		public string CharSet
		{
			get
			{
				return charset;
			}

			set
			{
				// A null or empty value leaves both the field and criteria unchanged, as in every
				// string setter below.
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					charset = value;
					// The charset goes in unquoted, at its place in the order of assignments
					// rather than at the front.
					Add("CHARSET " + value + " ");
				}
			}
		}

		public bool All
		{
			get
			{
				return all;
			}

			set
			{
				// Assigning false is ignored: the field keeps its value and nothing is appended,
				// so a flag once set to true cannot be turned off or taken out of the criteria.
				// Every bool setter below works the same way.
				if (value)
				{
					all = value;
					Add("ALL");
				}
			}
		}
        
		public bool Answered
		{
			get
			{
				return answered;
			}

			set
			{		           
				if (value)
				{
					answered = value;
					Add("ANSWERED");
				}
			}
		}

		public string Bcc
		{
			get
			{
				return bcc;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					bcc = value;
					// Quoting keeps a value with spaces as one argument; Header, Keyword and
					// Unkeyword insert their value as given instead.
					Add("BCC " + Quote(value) + " ");
				}
			}
		}

		public DateTime Before
		{
			get
			{
				return before;
			}

			set
			{
				// Date setters have no guard: any value, including the default year-1 date, is
				// stored and appended.
				before = value;	
				// dd-MMM-yyyy gives a two-digit day, an English three-letter month and a
				// four-digit year, joined by hyphens.
				Add("BEFORE " + value.ToString("dd-MMM-yyyy", cultureInfo));
			}
		}

		public string Body
		{
			get
			{
				return body;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					body = value;
					Add("BODY " + Quote(value) + " ");
				}
			}
		}

		public string Cc
		{
			get
			{
				return cc;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					cc = value;
					Add("CC " + Quote(value) + " ");
				}
			}
		}

		public bool Deleted
		{
			get
			{
				return deleted;
			}

			set
			{	
				if (value)
				{
					deleted = value;
					Add("DELETED");
				}
			}
		}

		public bool Draft
		{
			get
			{
				return draft;
			}

			set
			{
				if (value)
				{
					draft = value;
					Add("DRAFT");
				}
			}
		}

		public bool Flagged
		{
			get
			{
				return flagged;
			}

			set
			{
				if (value)
				{
					flagged = value;
					Add("FLAGGED");
				}
			}
		}

		public string From
		{
			get
			{
				return from;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					from = value;
					Add("FROM " + Quote(value) + " ");
				}
			}
		}

		public string Header
		{
			get
			{
				return header;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					header = value;
					// The value is appended without Quote, so any spaces in it reach the command
					// unchanged.
					Add("HEADER " + value + " ");
				}
			}
		}

		public string Keyword
		{
			get
			{
				return keyword;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					keyword = value;
					Add("KEYWORD " + value + " ");
				}
			}
		}

		public int Larger
		{
			get
			{
				return larger;
			}

			set
			{
				// Any int, including zero or a negative number, is stored and appended in decimal
				// as it stands.
				larger = value;
				Add("LARGER " + value);
			}
		}

		public bool New
		{
			get
			{
				return isNew;
			}

			set
			{
				if (value)
				{
					isNew = value;
					Add("NEW");
				}
			}
		}

		public bool Old
		{
			get
			{
				return old;
			}

			set
			{
				if (value)
				{
					old = value;
					Add("OLD");
				}
			}
		}

		public DateTime On
		{
			get
			{
				return on;
			}

			set
			{
				on = value;
				Add("ON " + value.ToString("dd-MMM-yyyy", cultureInfo));
			}
		}

		public bool Recent
		{
			get
			{
				return recent;
			}

			set
			{
				if (value)
				{
					recent = value;
					Add("RECENT");
				}
			}
		}

		public bool Seen
		{
			get
			{
				return seen;
			}

			set
			{
				if (value)
				{
					seen = value;
					Add("SEEN");
				}
			}
		}

		public DateTime SentBefore
		{
			get
			{
				return sentBefore;
			}

			set
			{
				sentBefore = value;
				Add("SENTBEFORE " + value.ToString("dd-MMM-yyyy", cultureInfo));
			}
		}

		public DateTime SentOn
		{
			get
			{
				return sentOn;
			}

			set
			{
				sentOn = value;
				Add("SENTON " + value.ToString("dd-MMM-yyyy", cultureInfo));
			}
		}

		public DateTime SentSince
		{
			get
			{
				return sentSince;
			}

			set
			{
				sentSince = value;
				Add("SENTSINCE " + value.ToString("dd-MMM-yyyy", cultureInfo));
			}
		}

		public DateTime Since
		{
			get
			{
				return since;
			}

			set
			{
				since = value;
				Add("SINCE " + value.ToString("dd-MMM-yyyy", cultureInfo));
			}
		}

		public int Smaller
		{
			get
			{
				return smaller;
			}

			set
			{
				smaller = value;
				Add("SMALLER " + value);
			}
		}

		public string Subject
		{
			get
			{
				return subject;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					subject = value;
					Add("SUBJECT " + Quote(value) + " ");
				}
			}
		}

		public string Text
		{
			get
			{
				return text;
			}

			set
			{	
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					text = value;
					Add("TEXT " + Quote(value) + " ");
				}
			}
		}

		public string To
		{
			get
			{
				return to;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					to = value;
					Add("TO " + Quote(value) + " ");
				}
			}
		}

		public int UID
		{
			get
			{
				return uid;
			}

			set
			{
				// Only a single number is written, in decimal and with no range check.
				uid = value;
				Add("UID " + value + " ");
			}
		}

		public bool Unanswered
		{
			get
			{
				return unanswered;
			}

			set
			{
				if (value)
				{
					unanswered = value;
					Add("UNANSWERED");
				}
			}
		}

		public bool Undeleted
		{
			get
			{
				return undeleted;
			}

			set
			{
				if (value)
				{
					undeleted = value;
					Add("UNDELETED");
				}
			}
		}

		public bool Undraft
		{
			get
			{
				return undraft;
			}

			set
			{
				if (value)
				{
					undraft = value;
					Add("UNDRAFT");
				}
			}
		}

		public bool Unflagged
		{
			get
			{
				return unflagged;
			}

			set
			{
				if (value)
				{
					unflagged = value;
					Add("UNFLAGGED");
				}
			}	
		}

		public string Unkeyword
		{
			get
			{
				return unkeyword;
			}

			set
			{
				if (value != null && value.Length>0)
				{
					CheckValue(value);
					unkeyword = value;
					Add("UNKEYWORD " + value + " ");
				}
			}
		}

		public bool Unseen
		{
			get
			{
				return unseen;
			}

			set
			{
				if (value)
				{
					unseen = value;
					Add("UNSEEN");
				}
			}
		}
		
        /// <summary>
        /// Trim drops the leading and trailing spaces left by Add, so a criteria of "ALL " returns
        /// "ALL"; if no property is set and Add is never called, the result is empty.
        /// </summary>
        public override string ToString()
		{
			return criteria.Trim();
		}
	}
}
