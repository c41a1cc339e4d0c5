/*
 * Describes one mail folder: the decoded full path, the delimiter, the name after the last
 * delimiter, and attribute flags. Unless code in this assembly changes them, the flags default to
 * selectable, children allowed and not marked. EncodeMailboxName and DecodeMailboxName convert
 * between .NET strings and the IMAP modified UTF-7 form of mailbox names. Besides that, they add
 * or remove backslash escapes before quotes and backslashes.
 */
using System;
using System.Collections;
using System.Text;

namespace Independentsoft.Email.Imap
{
	public class Folder
	{
		internal String FolderName;
		internal String FolderPath;
		internal String FolderDelimiter;
		internal Boolean MarkedFlag = false;
		internal Boolean SelectableFlag = true;
		internal Boolean ChildrenAllowedFlag = true;
		internal ArrayList attributeItems = new ArrayList();

		public Folder()
		{
		}

		public Folder(String name)
		{
			if (name != null)
			{
				this.FolderName = name;

				return;
			}

			throw new ImapException("EX7001211");
		}

		public Folder(String path, String delimiter)
		{
			if (path == null)
			{
				throw new ImapException("EX7011211");
			}

			if (delimiter == null)
			{
				throw new ImapException("EX9101211");
			}

			if (path.Length == 0)
			{
				// An empty path leaves the name, path and delimiter null.
				return;
			}

			path = DecodeMailboxName(path);

			this.FolderPath = path;
			this.FolderDelimiter = delimiter; 
			
			// Removes one trailing character so that the name is the last segment. With
			// "INBOX/Sent/" and "/", the name is "Sent" while Path keeps the trailing slash.
			if (path.EndsWith(delimiter))
			{
				path = path.Substring(0, path.Length - 1);
			}
			
			int delimiterIndex = path.LastIndexOf(delimiter);

			if (delimiterIndex > -1)
			{
				this.FolderName = path.Substring(delimiterIndex + 1);
			}
			else
			{
				this.FolderName = path;
			}
		}

		internal static String EncodeMailboxName(String inputString)
		{
			if (inputString == null)
			{
				return null;
			}

			StringBuilder returnStringBuilder = new StringBuilder();

			for (int j = 0; j < inputString.Length; j++)
			{
				// These two ranges cover printable ASCII except '&', which needs its own escape.
				if (inputString[j] >= ' ' && inputString[j] <= '%' || inputString[j] >= '\'' && inputString[j] <= '~')
				{
					if(inputString[j] == '"' || inputString[j] == '\\')
					{
						returnStringBuilder.Append('\\');
					}

					returnStringBuilder.Append(inputString[j]);
				}
				else if (inputString[j] == '&')
				{
					// A literal '&' is written as "&-", because a bare '&' would start an encoded
					// block.
					returnStringBuilder.Append("&-");
				}
				else
				{
					int firstIndex = j;
					
					// Extends the run so that adjacent non-ASCII characters share one encoded
					// block. A space ends the run and is copied as it is.
					while (j + 1 < inputString.Length && (inputString[j + 1] < ' ' || inputString[j + 1] >= (char)127))
					{
						j++;
					}

					// The .NET UTF-7 encoder returns ASCII bytes that begin with '+'. Modified
					// UTF-7 starts a block with '&' and uses ',' where base64 uses '/', which the
					// next two lines change.
					String encodedString = System.Text.Encoding.ASCII.GetString(System.Text.Encoding.UTF7.GetBytes(inputString.Substring(firstIndex, j-firstIndex+1)));

					encodedString = "&" + encodedString.Substring(1);
					encodedString = encodedString.Replace("/", ",");
					returnStringBuilder.Append(encodedString);
				}
			}
			string returnString = returnStringBuilder.ToString();
			return returnString;
		}

		internal static String DecodeMailboxName(String inputString)
		{
			if (inputString == null)
			{
				return null;
			}

			StringBuilder returnStringBuilder = new StringBuilder();

			for (int j = 0; j < inputString.Length; j++)
			{
				if ((inputString[j] == '&'))
				{
					// A '&' at the very end is kept as a literal character.
					if (j + 1 >= inputString.Length)
					{
						returnStringBuilder.Append(inputString[j]);
						break;
					}
					else if(inputString[j + 1] == '-')
					{
						returnStringBuilder.Append('&');
						j++;
						continue;
					}

					// Rebuilds standard UTF-7 from the block: '+' at the front and '/' in place of
					// ','. For example, "&AOk-" becomes "+AOk" and decodes to "é". The loop stops
					// on '-' without adding it, and the for loop's increment then skips it.
					String encodedString = "+";

					j++;
					while (j < inputString.Length && inputString[j] != '-')
					{
						if (inputString[j] == ',')
						{
							encodedString += '/';
							j++;
						}
						else
						{
							encodedString += inputString[j++];
						}
					}

					encodedString = System.Text.Encoding.UTF7.GetString(System.Text.Encoding.ASCII.GetBytes(encodedString));
					returnStringBuilder.Append(encodedString);
				}
				else if(inputString[j] == '\\')
				{
					if(j + 1 < inputString.Length)
					{
						if(inputString[j+1] == '"' || inputString[j+1] == '\\')
						{
							// Skips the escaping backslash so that only the quote or backslash
							// after it is added.
							j++;
						}
					}
					returnStringBuilder.Append(inputString[j]);
				}
				else
				{
					returnStringBuilder.Append(inputString[j]);
				}
			}
			return returnStringBuilder.ToString();
		}

		public String Name
		{
			get { return this.FolderName; }
		}

		public String Path
		{
			get { return this.FolderPath; }
		}

		public String Delimiter
		{
			get { return this.FolderDelimiter; }
		}
		
		public Boolean IsMarked
		{
			get { return this.MarkedFlag; }
		}

		public Boolean IsSelectable
		{
			get { return this.SelectableFlag; }
		}

		public Boolean AreChildrenAllowed
		{
			get { return this.ChildrenAllowedFlag; }
		}

		public String[] Attributes
		{
			get
			{
				// Returns a copy of the attributes as strings.
				String[] attributes= new String[this.attributeItems.Count];

				for (int i = 0; i < this.attributeItems.Count; i++)
				{
					attributes[i] = (String)attributeItems[i];
				}

				return attributes;
			}
		}
	}
}
