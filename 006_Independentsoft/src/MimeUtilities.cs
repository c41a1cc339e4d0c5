/*
 * Static helpers for reading and writing mail messages: they split a multipart byte body into
 * parts at a boundary, map charset names to .NET encodings, encode and decode header values as
 * chunks of encoded words, convert quoted-printable and base64, wrap long header lines, split
 * address lists, fix line endings and parse dates with a zone. Almost every literal (markers,
 * separators, charset and zone names, regex patterns, format strings) comes from
 * ResourceStringLoader.LookupString by number, so results depend on those table entries. Header
 * encoding runs SplitWords, then SplitIntoChunks, then per-chunk encoding, while header decoding
 * feeds each encoded word to the quoted-printable or base64 decoder. The one mutable shared state
 * is the static Random used to build boundaries.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Independentsoft.Email.Mime;

/// <summary>
/// Stateless apart from the static fields below; every member is static and callers may use any
/// method alone, in any order.
/// </summary>
internal class MimeUtilities
{
	/// <summary>
	/// One Random instance shared by every caller of NextRandomInt, so all boundaries in a process
	/// come from one sequence.
	/// </summary>
	private static Random random = new Random();

	/// <summary>
	/// The bytes CR LF CR LF, a blank line in CRLF form.
	/// </summary>
	internal static byte[] DoubleCrLf = new byte[] { 13, 10, 13, 10 };
	internal static readonly char[] LineBreakChars = new char[] { '\r', '\n' };
	internal static readonly char[] WhitespaceChars = new char[] { ' ', '\t' };
	/// <summary>
	/// SplitLines, InsertLineBreaks and DecodeHeaderValue step past a match by two characters (end
	/// + 2, 76 + 2 = 78), so the code relies on this string being two characters long.
	/// </summary>
	internal static readonly string Newline = ResourceStringLoader.LookupString(17420);
	internal static readonly char[] SpaceChars = new char[] { ' ' };
	internal static readonly char[] QuoteChars = new char[] { '"' };

	/// <summary>
	/// Parallel to CharsetNames: an input matching CharsetNames[i] is replaced by
	/// CharsetReplacements[i]. Both arrays hold 27 entries and must stay the same length and in the
	/// same order, or MapCharsetAlias returns the wrong name or indexes past the end.
	/// </summary>
	internal static string[] CharsetReplacements = new string[]
	{
		ResourceStringLoader.LookupString(17336),
		ResourceStringLoader.LookupString(17332),
		ResourceStringLoader.LookupString(17344),
		ResourceStringLoader.LookupString(17362),
		ResourceStringLoader.LookupString(17384),
		ResourceStringLoader.LookupString(17382),
		ResourceStringLoader.LookupString(17405),
		ResourceStringLoader.LookupString(16387),
		ResourceStringLoader.LookupString(16388),
		ResourceStringLoader.LookupString(16415),
		ResourceStringLoader.LookupString(16404),
		ResourceStringLoader.LookupString(16427),
		ResourceStringLoader.LookupString(16430),
		ResourceStringLoader.LookupString(16448),
		ResourceStringLoader.LookupString(16494),
		ResourceStringLoader.LookupString(16418),
		ResourceStringLoader.LookupString(16441),
		ResourceStringLoader.LookupString(16437),
		ResourceStringLoader.LookupString(16472),
		ResourceStringLoader.LookupString(16465),
		ResourceStringLoader.LookupString(16483),
		ResourceStringLoader.LookupString(16511),
		ResourceStringLoader.LookupString(16500),
		ResourceStringLoader.LookupString(16513),
		ResourceStringLoader.LookupString(16553),
		ResourceStringLoader.LookupString(16530),
		ResourceStringLoader.LookupString(16567)
	};

	/// <summary>
	/// Matched against lowercased input in IsKnownCharset and MapCharsetAlias, so an entry with an
	/// uppercase letter could never match. Entry 21 (20106) is also the charset that
	/// ContainsNonAscii(charset, value) treats as never needing encoding.
	/// </summary>
	internal static string[] CharsetNames = new string[]
	{
		ResourceStringLoader.LookupString(19710),
		ResourceStringLoader.LookupString(19722),
		ResourceStringLoader.LookupString(19718),
		ResourceStringLoader.LookupString(19728),
		ResourceStringLoader.LookupString(19533),
		ResourceStringLoader.LookupString(19547),
		ResourceStringLoader.LookupString(19542),
		ResourceStringLoader.LookupString(19556),
		ResourceStringLoader.LookupString(19577),
		ResourceStringLoader.LookupString(19568),
		ResourceStringLoader.LookupString(19593),
		ResourceStringLoader.LookupString(19596),
		ResourceStringLoader.LookupString(19587),
		ResourceStringLoader.LookupString(19591),
		ResourceStringLoader.LookupString(19615),
		ResourceStringLoader.LookupString(19600),
		ResourceStringLoader.LookupString(19631),
		ResourceStringLoader.LookupString(19643),
		ResourceStringLoader.LookupString(18522),
		ResourceStringLoader.LookupString(18515),
		ResourceStringLoader.LookupString(18536),
		ResourceStringLoader.LookupString(20106),
		ResourceStringLoader.LookupString(18532),
		ResourceStringLoader.LookupString(17140),
		ResourceStringLoader.LookupString(18545),
		ResourceStringLoader.LookupString(18591),
		ResourceStringLoader.LookupString(18602)
	};

	/// <summary>
	/// Hours that ParseMailDate adds to a parsed date for a named zone; 36 entries, matching the
	/// initial capacity. Keys are compared case-sensitively with the default comparer, and a
	/// duplicate key would make the collection initializer throw while the type is initialized.
	/// </summary>
	private static readonly Dictionary<string, int> ZoneHourOffsets = new Dictionary<string, int>(36)
	{
		{ ResourceStringLoader.LookupString(17428), 1 },
		{ ResourceStringLoader.LookupString(17270), 2 },
		{ ResourceStringLoader.LookupString(20316), 3 },
		{ ResourceStringLoader.LookupString(20306), 4 },
		{ ResourceStringLoader.LookupString(20304), 5 },
		{ ResourceStringLoader.LookupString(20310), 6 },
		{ ResourceStringLoader.LookupString(20308), 7 },
		{ ResourceStringLoader.LookupString(20330), 8 },
		{ ResourceStringLoader.LookupString(20328), 9 },
		{ ResourceStringLoader.LookupString(20334), 10 },
		{ ResourceStringLoader.LookupString(20332), 11 },
		{ ResourceStringLoader.LookupString(20322), 12 },
		{ ResourceStringLoader.LookupString(20320), -1 },
		{ ResourceStringLoader.LookupString(20326), -2 },
		{ ResourceStringLoader.LookupString(20324), -3 },
		{ ResourceStringLoader.LookupString(17264), -4 },
		{ ResourceStringLoader.LookupString(20346), -5 },
		{ ResourceStringLoader.LookupString(20344), -6 },
		{ ResourceStringLoader.LookupString(20350), -7 },
		{ ResourceStringLoader.LookupString(20348), -8 },
		{ ResourceStringLoader.LookupString(20338), -9 },
		{ ResourceStringLoader.LookupString(20336), -10 },
		{ ResourceStringLoader.LookupString(20099), -11 },
		{ ResourceStringLoader.LookupString(20342), -12 },
		{ ResourceStringLoader.LookupString(20340), 0 },
		{ ResourceStringLoader.LookupString(20362), 0 },
		{ ResourceStringLoader.LookupString(20361), 0 },
		{ ResourceStringLoader.LookupString(20365), 1 },
		{ ResourceStringLoader.LookupString(20353), 5 },
		{ ResourceStringLoader.LookupString(20357), 4 },
		{ ResourceStringLoader.LookupString(20377), 6 },
		{ ResourceStringLoader.LookupString(20381), 5 },
		{ ResourceStringLoader.LookupString(20369), 7 },
		{ ResourceStringLoader.LookupString(20373), 6 },
		{ ResourceStringLoader.LookupString(20393), 8 },
		{ ResourceStringLoader.LookupString(20397), 7 }
	};

	/// <summary>
	/// Compares the lowercased input (current culture) with each CharsetNames entry; a null value
	/// throws NullReferenceException.
	/// </summary>
	internal static bool IsKnownCharset(string value)
	{
		string lowerValue = value.ToLower();

		for(int i = 0; i < CharsetNames.Length; i++)
		{
			if(lowerValue == CharsetNames[i])
			{
				return true;
			}
		}

		return false;
	}

	/// <summary>
	/// Uses the same lowercased linear search as IsKnownCharset but returns the entry at the same
	/// index in CharsetReplacements; when nothing matches, the input comes back in its original
	/// case.
	/// </summary>
	internal static string MapCharsetAlias(string value)
	{
		string lowerValue = value.ToLower();

		for(int i = 0; i < CharsetNames.Length; i++)
		{
			if(lowerValue == CharsetNames[i])
			{
				return CharsetReplacements[i];
			}
		}

		return value;
	}

	/// <summary>
	/// Each part is the run of bytes between the end of one boundary match and the start of the
	/// next. If the opening boundary or a closing line after it is missing, the result is an empty
	/// list.
	/// </summary>
	internal static ArrayList SplitBinaryParts(byte[] data, string boundary)
	{
		ArrayList dataList = new ArrayList();

		// The closing line is the boundary line plus the same prefix again, so every closing line
		// also begins with the boundary bytes.
		string boundaryLine = ResourceStringLoader.LookupString(17194) + boundary;
		string closingLine = boundaryLine + ResourceStringLoader.LookupString(17194);

		byte[] boundaryBytes = Encoding.ASCII.GetBytes(boundaryLine);
		byte[] closingBytes = Encoding.ASCII.GetBytes(closingLine);

		int boundaryPosition = IndexOfBytes(data, boundaryBytes);

		if(boundaryPosition <= -1)
		{
			return dataList;
		}

		// The closing line is searched only after the first boundary, so a closing line before it
		// does not count.
		int closingPosition = IndexOfBytesFrom(data, closingBytes, boundaryPosition + boundaryBytes.Length);

		if(closingPosition <= -1)
		{
			return dataList;
		}

		// Because the closing line starts with the boundary bytes, this search also finds the
		// closing position, which is how the loop below reaches it.
		int next = IndexOfBytesFrom(data, boundaryBytes, boundaryPosition + boundaryBytes.Length);

		// The loop stops when no further boundary exists (next is -1) or when two boundaries
		// touch, so a zero-length part ends the split instead of adding an empty array.
		while(next > boundaryPosition + boundaryBytes.Length)
		{
			// Example: a boundary of 10 bytes at 0 and the next at 50 give a 40-byte part copied
			// from offsets 10 to 49, including any line break after the boundary.
			byte[] temp = new byte[next - boundaryPosition - boundaryBytes.Length];
			Array.Copy(data, boundaryPosition + boundaryBytes.Length, temp, 0, temp.Length);

			dataList.Add(temp);

			// Parts after the closing line are never collected.
			if(next == closingPosition)
			{
				break;
			}

			boundaryPosition = next;
			next = IndexOfBytesFrom(data, boundaryBytes, next + boundaryBytes.Length);
		}

		return dataList;
	}

	/// <summary>
	/// Returns UTF-8 for null or empty names and whenever both lookups fail, so callers always get
	/// an encoding.
	/// </summary>
	internal static Encoding GetEncodingByName(string value)
	{
		Encoding encoding = Encoding.UTF8;

		if(!String.IsNullOrEmpty(value))
		{
			try
			{
				encoding = Encoding.GetEncoding(value);
			}
			catch
			{
				// On the first failure, the first matching rule of four rewrites the name. The
				// first three test the lowercased name for a substring; the fourth tests its
				// prefix. Then a single retry follows.
				if(value.ToLower().IndexOf(ResourceStringLoader.LookupString(20042)) > -1)
				{
					value = ResourceStringLoader.LookupString(20047);
				}
				else if(value.ToLower().IndexOf(ResourceStringLoader.LookupString(20056)) > -1)
				{
					value = ResourceStringLoader.LookupString(20061);
				}
				else if(value.ToLower().IndexOf(ResourceStringLoader.LookupString(20078)) > -1)
				{
					// Replace here acts on the original-case value, while the test above used the
					// lowercased one.
					value = value.Replace(ResourceStringLoader.LookupString(20070), ResourceStringLoader.LookupString(20091));
				}
				else if(value.ToLower().StartsWith(ResourceStringLoader.LookupString(20070)))
				{
					value = value.Replace(ResourceStringLoader.LookupString(20070), ResourceStringLoader.LookupString(20093));
				}

				// A second failure is swallowed, leaving encoding at UTF-8.
				try
				{
					encoding = Encoding.GetEncoding(value);
				}
				catch
				{
				}
			}
		}

		return encoding;
	}

	/// <summary>
	/// Checks UTF-16 code units, so any character above 127, including each half of a surrogate
	/// pair, counts; an empty string gives false.
	/// </summary>
	internal static bool ContainsNonAscii(string value)
	{
		char[] valueArray = value.ToCharArray();

		for(int i = 0; i < valueArray.Length; i++)
		{
			if(valueArray[i] > 127)
			{
				return true;
			}
		}

		return false;
	}

	internal static bool ContainsNonAscii(string charset, string value)
	{
		// For the charset in the 20106 entry the result is always false, whatever the value holds.
		if(charset.ToLower() != ResourceStringLoader.LookupString(20106))
		{
			char[] valueArray = value.ToCharArray();

			for(int i = 0; i < valueArray.Length; i++)
			{
				if(valueArray[i] > 127)
				{
					return true;
				}
			}
		}

		return false;
	}

	/// <summary>
	/// True only when the word contains neither of the two separator strings, has an opening
	/// marker, has a closing marker at or after it, and has the 18000 marker in the span between
	/// them. SplitIntoChunks keeps such words as a chunk of their own.
	/// </summary>
	private static bool IsDelimitedToken(string value)
	{
		if(value.IndexOf(ResourceStringLoader.LookupString(18154)) > -1)
		{
			return false;
		}

		if(value.IndexOf(ResourceStringLoader.LookupString(16988)) > -1)
		{
			return false;
		}

		int open = value.IndexOf(ResourceStringLoader.LookupString(17640));

		if(open == -1)
		{
			return false;
		}

		// The close search starts at the opening index, so the closing marker cannot come before
		// it.
		int close = value.IndexOf(ResourceStringLoader.LookupString(17646), open);

		if(close == -1)
		{
			return false;
		}

		int marker = value.IndexOf(ResourceStringLoader.LookupString(18000));

		if(marker == -1)
		{
			return false;
		}

		if(marker < open)
		{
			return false;
		}

		if(marker > close)
		{
			return false;
		}

		return true;
	}

	/// <summary>
	/// Returns an empty string for any HeaderEncoding other than the two handled. An unknown
	/// charset falls back to UTF-8, and the name written into each word becomes the 17628 entry, so
	/// the label matches the bytes.
	/// </summary>
	internal static string EncodeHeaderValue(string value, string charset, HeaderEncoding headerEncoding)
	{
		Encoding encoding = null;

		try
		{
			encoding = Encoding.GetEncoding(charset);
		}
		catch
		{
			encoding = Encoding.UTF8;
			charset = ResourceStringLoader.LookupString(17628);
		}

		string result = "";

		if(headerEncoding == HeaderEncoding.QuotedPrintable)
		{
			// Chunks stay under 68 characters before encoding. Only chunks with a character above
			// 127 are wrapped in an encoded word; pure ASCII chunks are kept as raw text.
			string[] chunks = SplitIntoChunks(value, 68);

			for(int i = 0; i < chunks.Length; i++)
			{
				string chunk = chunks[i];

				if(ContainsNonAscii(chunks[i]))
				{
					string encoded = EncodeQuotedPrintable(chunks[i], encoding);

					// An encoded word is built as the 17604 prefix, the charset, a 17630
					// separator, the encoding token, another separator, the encoded data and the
					// 17627 suffix.
					chunk = string.Concat(new string[] { ResourceStringLoader.LookupString(17604), charset, ResourceStringLoader.LookupString(17630), MimeValueConverter.FormatHeaderEncoding(headerEncoding), ResourceStringLoader.LookupString(17630), encoded, ResourceStringLoader.LookupString(17627) });
				}

				// The 18154 separator goes between chunks unless the text so far already ends with
				// it or with 16988. The check also runs for the first chunk, while result is still
				// empty.
				if(result.EndsWith(ResourceStringLoader.LookupString(18154)) || result.EndsWith(ResourceStringLoader.LookupString(16988)))
				{
					result += chunk;
				}
				else
				{
					result = result + ResourceStringLoader.LookupString(18154) + chunk;
				}
			}
		}
		else if(headerEncoding == HeaderEncoding.Binary)
		{
			string[] chunks = SplitIntoChunks(value, 68);

			for(int i = 0; i < chunks.Length; i++)
			{
				string chunk = chunks[i];

				if(ContainsNonAscii(chunks[i]))
				{
					// Here the chunk's bytes in the chosen encoding are base64-encoded instead of
					// quoted-printable.
					byte[] bytes = encoding.GetBytes(chunks[i]);
					string encoded = Convert.ToBase64String(bytes, 0, bytes.Length);

					chunk = string.Concat(new string[] { ResourceStringLoader.LookupString(17604), charset, ResourceStringLoader.LookupString(17630), MimeValueConverter.FormatHeaderEncoding(headerEncoding), ResourceStringLoader.LookupString(17630), encoded, ResourceStringLoader.LookupString(17627) });
				}

				if(result.EndsWith(ResourceStringLoader.LookupString(18154)) || result.EndsWith(ResourceStringLoader.LookupString(16988)))
				{
					result += chunk;
				}
				else
				{
					result = result + ResourceStringLoader.LookupString(18154) + chunk;
				}
			}
		}

		return result;
	}

	/// <summary>
	/// The value is first passed through the encoding and back, so characters it cannot represent
	/// become whatever its fallback yields before escaping.
	/// </summary>
	internal static string EncodeQuotedPrintable(string value, Encoding encoding)
	{
		byte[] bytes = encoding.GetBytes(value);
		char[] characters = encoding.GetChars(bytes);
		StringBuilder encodedValue = new StringBuilder(bytes.Length);

		for(int i = 0; i < characters.Length; i++)
		{
			int character = characters[i];

			// Printable ASCII from 33 to 126, except 61, is copied as is; 61 falls to the escape
			// branch below, like controls, space and 127.
			if((character >= 33 && character <= 60) || (character >= 62 && character <= 126))
			{
				encodedValue.Append(characters[i]);
			}
			else if(character > 127)
			{
				// A character above 127 is encoded alone, and each of its bytes becomes the 17279
				// marker plus its code formatted with the 20099 format string, left-padded with
				// the 20097 string when that gives a single character.
				byte[] outputBytes = encoding.GetBytes(characters[i].ToString());

				for(int j = 0; j < outputBytes.Length; j++)
				{
					string temp = outputBytes[j].ToString(ResourceStringLoader.LookupString(20099));

					if(temp.Length == 1)
					{
						temp = ResourceStringLoader.LookupString(20097) + temp;
					}

					temp = ResourceStringLoader.LookupString(17279) + temp;

					encodedValue.Append(temp);
				}
			}
			else
			{
				// Characters up to 127 are escaped from their own code, not from encoded bytes,
				// using the same format and padding as above.
				string temp = character.ToString(ResourceStringLoader.LookupString(20099));

				if(temp.Length == 1)
				{
					temp = ResourceStringLoader.LookupString(20097) + temp;
				}

				temp = ResourceStringLoader.LookupString(17279) + temp;

				encodedValue.Append(temp);
			}
		}

		return encodedValue.ToString();
	}

	/// <summary>
	/// Identical to EncodeQuotedPrintable except that tab (9) and space (32) are copied rather than
	/// escaped.
	/// </summary>
	internal static string EncodeQuotedPrintableHeader(string value, Encoding encoding)
	{
		byte[] bytes = encoding.GetBytes(value);
		char[] characters = encoding.GetChars(bytes);
		StringBuilder encodedValue = new StringBuilder(bytes.Length);

		for(int i = 0; i < characters.Length; i++)
		{
			int character = characters[i];

			if((character >= 33 && character <= 60) || (character >= 62 && character <= 126) || character == 9 || character == 32)
			{
				encodedValue.Append(characters[i]);
			}
			else if(character > 127)
			{
				byte[] outputBytes = encoding.GetBytes(characters[i].ToString());

				for(int j = 0; j < outputBytes.Length; j++)
				{
					string temp = outputBytes[j].ToString(ResourceStringLoader.LookupString(20099));

					if(temp.Length == 1)
					{
						temp = ResourceStringLoader.LookupString(20097) + temp;
					}

					temp = ResourceStringLoader.LookupString(17279) + temp;

					encodedValue.Append(temp);
				}
			}
			else
			{
				string temp = character.ToString(ResourceStringLoader.LookupString(20099));

				if(temp.Length == 1)
				{
					temp = ResourceStringLoader.LookupString(20097) + temp;
				}

				temp = ResourceStringLoader.LookupString(17279) + temp;

				encodedValue.Append(temp);
			}
		}

		return encodedValue.ToString();
	}

	/// <summary>
	/// Decodes every encoded word in value and keeps the plain text between words. The ref
	/// parameters are left holding the charset and encoding of the last word decoded, and value
	/// comes back unchanged when no start marker is followed by an end marker.
	/// </summary>
	internal static string DecodeHeaderValue(string value, ref HeaderEncoding headerEncoding, ref string charset)
	{
		int start = value.IndexOf(ResourceStringLoader.LookupString(17604));

		if(start == -1)
		{
			return value;
		}

		int end = value.IndexOf(ResourceStringLoader.LookupString(17627), start);

		if(end == -1)
		{
			return value;
		}

		if(end < start)
		{
			return value;
		}

		// Substitution over the whole value before parsing; positions are searched again
		// afterwards, except the first start index.
		value = value.Replace(ResourceStringLoader.LookupString(20103), ResourceStringLoader.LookupString(20121));

		string result = value.Substring(0, start);

		while(true)
		{
			// The code treats the start marker as two characters. Example: start 5 puts the
			// charset at 7; a separator at 12 gives a five-character charset, the encoding letter
			// at 13, and text from 15 to end-1 when the second separator is at 14.
			int charsetEnd = value.IndexOf(ResourceStringLoader.LookupString(17630), start + 2);

			if(charsetEnd > -1)
			{
				int encodingEnd = value.IndexOf(ResourceStringLoader.LookupString(17630), charsetEnd + 1);

				if(encodingEnd > -1)
				{
					end = value.IndexOf(ResourceStringLoader.LookupString(17627), encodingEnd + 1);

					if(end == -1)
					{
						// With no end marker after the second separator, the text is taken to run
						// to two characters before the end of value.
						end = value.Length - 2;
					}

					charset = value.Substring(start + 2, charsetEnd - start - 2);

					string encodingName = value.Substring(charsetEnd + 1, 1);
					string text = value.Substring(encodingEnd + 1, end - encodingEnd - 1);

					if(encodingName == ResourceStringLoader.LookupString(17264) || encodingName == ResourceStringLoader.LookupString(20114))
					{
						headerEncoding = HeaderEncoding.QuotedPrintable;

						Encoding encoding = null;

						try
						{
							encoding = Encoding.GetEncoding(charset);
						}
						catch
						{
							encoding = Encoding.UTF8;
							charset = ResourceStringLoader.LookupString(17628);
						}

						string decoded = DecodeQuotedPrintableToString(text, encoding);
						// The 16986 string in decoded text becomes the 18154 separator; the base64
						// branch does the same.
						decoded = decoded.Replace(ResourceStringLoader.LookupString(16986), ResourceStringLoader.LookupString(18154));

						result += decoded;
					}
					else if(encodingName == ResourceStringLoader.LookupString(17270) || encodingName == ResourceStringLoader.LookupString(20112))
					{
						headerEncoding = HeaderEncoding.Binary;

						Encoding encoding = null;

						try
						{
							encoding = Encoding.GetEncoding(charset);
						}
						catch
						{
							encoding = Encoding.UTF8;
							charset = ResourceStringLoader.LookupString(17628);
						}

						string decoded = DecodeBase64ToString(text, encoding);
						decoded = decoded.Replace(ResourceStringLoader.LookupString(16986), ResourceStringLoader.LookupString(18154));

						result += decoded;
					}
				}
			}

			// Searching from end + 2 again treats the end marker as two characters.
			start = value.IndexOf(ResourceStringLoader.LookupString(17604), end + 2);

			if(start == -1)
			{
				// After the last word, everything after its end marker is appended verbatim.
				result += value.Substring(end + 2, value.Length - end - 2);
				return result;
			}

			int previousEnd = end;

			end = value.IndexOf(ResourceStringLoader.LookupString(17627), start);

			// Text between two words, such as whitespace, is copied unchanged.
			result += value.Substring(previousEnd + 2, start - previousEnd - 2);

			if(end == -1)
			{
				// When a later start marker has no end marker, the function returns at once and
				// the text from that marker onward is left out.
				return result;
			}
		}
	}

	/// <summary>
	/// Lines come from SplitLines with their Newline kept; lines under 76 characters are copied
	/// unchanged.
	/// </summary>
	internal static string WrapHeaderLines(string value)
	{
		StringBuilder builder = new StringBuilder(value.Length);

		string[] lines = SplitLines(value);

		for(int i = 0; i < lines.Length; i++)
		{
			if(lines[i].Length >= 76)
			{
				string[] words = SplitWords(lines[i]);

				string line = "";

				for(int j = 0; j < words.Length; j++)
				{
					// A word is flushed before the line would reach 76 characters, and the 17060
					// string is appended to each flushed line. A single word of 76 or more
					// characters is never broken, and since SplitWords makes every space or tab
					// its own word, a continuation line may begin with one.
					if(line.Length + words[j].Length >= 76)
					{
						if(line.Length > 0)
						{
							line += ResourceStringLoader.LookupString(17060);
							builder.Append(line);
							line = "";
						}

						line += words[j];
					}
					else
					{
						line += words[j];
					}
				}

				if(line.Length > 0)
				{
					line += ResourceStringLoader.LookupString(17060);
					builder.Append(line);
				}
			}
			else
			{
				builder.Append(lines[i]);
			}
		}

		return builder.ToString();
	}

	/// <summary>
	/// Inserts Newline after every 76 characters. Example: a length of 200 gives capacity 204;
	/// position 76 and then 154 are below 205, so two 76-character lines are written and the last
	/// 48 characters (152 to 199) are appended without a break.
	/// </summary>
	internal static string InsertLineBreaks(string value)
	{
		int length = value.Length;
		int lineCount = value.Length / 76;
		int capacity = length + lineCount * 2;

		StringBuilder builder = new StringBuilder(capacity);

		int position = 76;
		int start = 0;

		while(position < capacity + 1)
		{
			string line = value.Substring(start, 76);
			builder.Append(line + Newline);

			position += 78;
			start += 76;
		}

		builder.Append(value.Substring(start));

		return builder.ToString();
	}

	/// <summary>
	/// Decodes with the lenient parser, so input that cannot be decoded yields an empty string
	/// instead of an exception.
	/// </summary>
	internal static string DecodeBase64ToString(string value, Encoding encoding)
	{
		byte[] bytes = ParseBase64Lenient(value);

		return encoding.GetString(bytes, 0, bytes.Length);
	}

	/// <summary>
	/// Removes Newline and trailing dots, then tries to decode. On failure the value is given a
	/// trailing 20118 string, or a 17279 one if it already ends in 17279, and every 18154 string is
	/// removed. A second decode always runs, even after the first succeeded, and an empty array is
	/// returned if both fail.
	/// </summary>
	internal static byte[] ParseBase64Lenient(string value)
	{
		value = value.Replace(Newline, string.Empty);

		GC.Collect();

		value = value.TrimEnd(new char[] { '.' });

		byte[] result = new byte[0];

		try
		{
			result = Convert.FromBase64String(value);
		}
		catch
		{
			if(!value.EndsWith(ResourceStringLoader.LookupString(20118)))
			{
				if(value.EndsWith(ResourceStringLoader.LookupString(17279)))
				{
					value += ResourceStringLoader.LookupString(17279);
				}
				else
				{
					value += ResourceStringLoader.LookupString(20118);
				}
			}

			value = value.Replace(ResourceStringLoader.LookupString(18154), string.Empty);

			GC.Collect();
		}

		try
		{
			result = Convert.FromBase64String(value);
		}
		catch
		{
		}

		return result;
	}

	/// <summary>
	/// Same repair as ParseBase64Lenient, but without removing Newline; the second decode runs only
	/// after the first one fails.
	/// </summary>
	internal static byte[] ParseBase64Trimmed(string value)
	{
		value = value.TrimEnd(new char[] { '.' });

		byte[] result = new byte[0];

		try
		{
			result = Convert.FromBase64String(value);
		}
		catch
		{
			if(!value.EndsWith(ResourceStringLoader.LookupString(20118)))
			{
				if(value.EndsWith(ResourceStringLoader.LookupString(17279)))
				{
					value += ResourceStringLoader.LookupString(17279);
				}
				else
				{
					value += ResourceStringLoader.LookupString(20118);
				}
			}

			value = value.Replace(ResourceStringLoader.LookupString(18154), string.Empty);

			try
			{
				result = Convert.FromBase64String(value);
			}
			catch
			{
			}
		}

		return result;
	}

	/// <summary>
	/// An OverflowException returns the encoded text itself. Any other failure is rethrown as
	/// MessageFormatException with the original exception as its cause.
	/// </summary>
	internal static string DecodeQuotedPrintableToString(string value, Encoding encoding)
	{
		try
		{
			byte[] bytes = DecodeQuotedPrintable(value);

			return encoding.GetString(bytes, 0, bytes.Length);
		}
		catch(OverflowException)
		{
			return value;
		}
		catch(Exception ex)
		{
			throw new MessageFormatException(ex.Message, ex);
		}
	}

	/// <summary>
	/// First rewrites the 17076 and 17072 strings and deletes every 17060 string (the one
	/// WrapHeaderLines appends to wrapped lines). ASCII encoding then turns each non-ASCII
	/// character into '?', so the byte input holds only values up to 127.
	/// </summary>
	internal static byte[] DecodeQuotedPrintable(string value)
	{
		value = value.Replace(ResourceStringLoader.LookupString(17076), ResourceStringLoader.LookupString(16988));
		value = value.Replace(ResourceStringLoader.LookupString(17072), ResourceStringLoader.LookupString(18154));
		value = value.Replace(ResourceStringLoader.LookupString(17060), "");

		byte[] input = Encoding.ASCII.GetBytes(value);
		// Decoding never produces more bytes than it reads, so a buffer of input size is enough;
		// the result is trimmed at the end.
		byte[] output = new byte[input.Length];

		int outputLength = 0;
		int lineEnd = 0;
		int lineStart = 0;
		byte[] line = null;

		for(int i = 0; i < input.Length; i++)
		{
			// A CR does not end a line, but it stays inside the copied line and is copied to the
			// output like any other byte.
			if(input[i] == 13)
			{
				continue;
			}

			// A line ends after each LF, or at the last byte when the input does not end with LF.
			if(input[i] == 10)
			{
				lineEnd = i + 1;
			}
			else if(i < input.Length - 1)
			{
				continue;
			}
			else
			{
				lineEnd = input.Length;
			}

			if(lineEnd > 1)
			{
				line = new byte[lineEnd - lineStart];
				Array.Copy(input, lineStart, line, 0, lineEnd - lineStart);
				lineStart = lineEnd;
			}
			else
			{
				line = new byte[input.Length - lineStart];
				Array.Copy(input, lineStart, line, 0, input.Length - lineStart);
				lineStart = input.Length;
			}

			for(int j = 0; j < line.Length; j++)
			{
				byte current = line[j];

				// Bytes above 126 are dropped.
				if(current > 126)
				{
					continue;
				}

				if(current == 61)
				{
					// An '=' (61) among the last two bytes of a line is dropped, and the bytes
					// after it are copied as they are.
					if(j >= line.Length - 2)
					{
						continue;
					}

					int first = line[j + 1];
					int second = line[j + 2];

					// The pair is decoded only when both characters are hex digits (0-9, A-F);
					// otherwise only the marker is dropped.
					if(((first > 47 && first < 58) || (first > 64 && first < 71)) && ((second > 47 && second < 58) || (second > 64 && second < 71)))
					{
						// Example: "=3D" gives byte 0x3D and skips both digits. With "=4g" only
						// the '=' is dropped, so '4' and 'g' are copied.
						string hex = Convert.ToString((char)first) + char.ToString((char)second);

						try
						{
							byte decodedByte = byte.Parse(hex, NumberStyles.HexNumber);
							output[outputLength++] = decodedByte;
						}
						catch
						{
						}

						j += 2;
					}

					continue;
				}

				output[outputLength++] = current;
			}
		}

		byte[] result = new byte[outputLength];
		Array.Copy(output, 0, result, 0, outputLength);

		return result;
	}

	/// <summary>
	/// Splits at whichever of the two separators (17153, 18083) comes first in the remaining text.
	/// A separator inside the first quoted span of that text is skipped by searching again after
	/// the closing quote.
	/// </summary>
	internal static MailboxCollection ParseMailboxList(string value)
	{
		MailboxCollection result = new MailboxCollection();

		int comma = value.IndexOf(ResourceStringLoader.LookupString(17153));
		int semicolon = value.IndexOf(ResourceStringLoader.LookupString(18083));

		int separator = (comma == -1 && semicolon > -1) || (comma > -1 && semicolon > -1 && semicolon < comma) ? semicolon : comma;

		while(separator > -1)
		{
			int openQuote = value.IndexOf(ResourceStringLoader.LookupString(18002));
			int closeQuote = value.IndexOf(ResourceStringLoader.LookupString(18002), openQuote + 1);

			// Only the first pair of 18002 quote markers in the current remainder is checked;
			// without a closing quote, closeQuote is -1 and the separator always splits.
			if(openQuote >= separator || separator >= closeQuote)
			{
				string address = value.Substring(0, separator);
				value = value.Substring(separator + 1);

				result.Add(new Mailbox(address));

				comma = value.IndexOf(ResourceStringLoader.LookupString(17153));
				semicolon = value.IndexOf(ResourceStringLoader.LookupString(18083));
			}
			else
			{
				comma = value.IndexOf(ResourceStringLoader.LookupString(17153), closeQuote + 1);
				semicolon = value.IndexOf(ResourceStringLoader.LookupString(18083), closeQuote + 1);
			}

			separator = (comma == -1 && semicolon > -1) || (comma > -1 && semicolon > -1 && semicolon < comma) ? semicolon : comma;
		}

		// The remainder is always added, so empty input or a trailing separator yields a Mailbox
		// built from an empty string.
		result.Add(new Mailbox(value));

		return result;
	}

	/// <summary>
	/// Each piece keeps its Newline, and the last piece is the rest of the text, which may be
	/// empty, so joining the pieces gives back the input exactly.
	/// </summary>
	private static string[] SplitLines(string value)
	{
		ArrayList lines = new ArrayList();

		int end = value.IndexOf(Newline);
		int start = 0;
		string line = "";

		while(end > -1)
		{
			line = value.Substring(start, end + 2 - start);
			start = end + 2;
			lines.Add(line);
			end = value.IndexOf(Newline, start);
		}

		line = value.Substring(start);
		lines.Add(line);

		string[] result = new string[lines.Count];

		for(int i = 0; i < lines.Count; i++)
		{
			result[i] = (string)lines[i];
		}

		return result;
	}

	/// <summary>
	/// Greedy packing: words are joined while the total stays under maxLength. Example with 68: a
	/// 60-character chunk plus a 10-character word gives 70, so the chunk is flushed and the word
	/// starts a new one. Delimited tokens always stand alone, and an oversized word becomes its own
	/// unbroken chunk.
	/// </summary>
	private static string[] SplitIntoChunks(string value, int maxLength)
	{
		ArrayList chunks = new ArrayList();
		string current = "";
		string[] words = SplitWords(value);

		for(int i = 0; i < words.Length; i++)
		{
			if(IsDelimitedToken(words[i]))
			{
				if(current.Length > 0)
				{
					chunks.Add(current);
					current = "";
				}

				chunks.Add(words[i]);
			}
			else if(current.Length + words[i].Length < maxLength)
			{
				current += words[i];
			}
			else
			{
				if(current.Length > 0)
				{
					chunks.Add(current);
					current = "";
				}

				current += words[i];
			}
		}

		if(current.Length > 0)
		{
			chunks.Add(current);
		}

		string[] result = new string[chunks.Count];

		for(int i = 0; i < chunks.Count; i++)
		{
			result[i] = (string)chunks[i];
		}

		return result;
	}

	/// <summary>
	/// Packs words the same way as SplitIntoChunks, without the delimited-token rule, and joins the
	/// lines with the 20117 string; values no longer than maxLength come back untouched.
	/// </summary>
	internal static string JoinWrapped(string value, int maxLength)
	{
		if(value.Length <= maxLength)
		{
			return value;
		}

		ArrayList lines = new ArrayList();
		string[] words = SplitWords(value);
		string current = "";

		for(int i = 0; i < words.Length; i++)
		{
			if(current.Length + words[i].Length < maxLength)
			{
				current += words[i];
			}
			else
			{
				if(current.Length > 0)
				{
					lines.Add(current);
					current = "";
				}

				current += words[i];
			}
		}

		if(current.Length > 0)
		{
			lines.Add(current);
		}

		string result = "";

		for(int i = 0; i < lines.Count; i++)
		{
			result += (string)lines[i];

			if(i < lines.Count - 1)
			{
				result += ResourceStringLoader.LookupString(20117);
			}
		}

		return result;
	}

	/// <summary>
	/// Each space or tab becomes a one-character word and each run of other characters becomes a
	/// word. "a  b" gives "a", " ", " ", "b", so joining the words gives back the input. Text over
	/// 2,097,152 characters is returned as one word.
	/// </summary>
	private static string[] SplitWords(string value)
	{
		if(value.Length > 2097152)
		{
			return new string[] { value };
		}

		ArrayList words = new ArrayList();
		char[] characters = value.ToCharArray();
		string word = "";

		for(int i = 0; i < characters.Length; i++)
		{
			if(characters[i] == ' ' || characters[i] == '\t')
			{
				if(word.Length > 0)
				{
					words.Add(word);
				}

				word = "";
				word += characters[i];
			}
			else if(i == 0)
			{
				word += characters[i];
			}
			else if(characters[i - 1] == ' ' || characters[i - 1] == '\t')
			{
				if(word.Length > 0)
				{
					words.Add(word);
				}

				word = "";
				word += characters[i];
			}
			else
			{
				word += characters[i];
			}
		}

		if(word.Length > 0)
		{
			words.Add(word);
		}

		string[] result = new string[words.Count];

		for(int i = 0; i < words.Count; i++)
		{
			result[i] = (string)words[i];
		}

		return result;
	}

	internal static int IndexOfBytes(byte[] value, byte[] match)
	{
		return IndexOfBytesFrom(value, match, 0);
	}

	/// <summary>
	/// Plain nested scan, returning the first index at or after start, or -1. A start past the last
	/// possible position, or an empty match, returns -1 because matched is never set.
	/// </summary>
	internal static int IndexOfBytesFrom(byte[] value, byte[] match, int start)
	{
		bool matched = false;

		for(int i = start; i <= value.Length - match.Length; i++)
		{
			for(int j = 0; j < match.Length; j++)
			{
				if(value[i + j] != match[j])
				{
					matched = false;
					break;
				}

				matched = true;
			}

			if(matched)
			{
				return i;
			}
		}

		return -1;
	}

	/// <summary>
	/// Two replacements in order, both to the 18154 separator; the first runs before the second
	/// sees the text.
	/// </summary>
	internal static string NormalizeNewlines(string value)
	{
		string result = value.Replace(ResourceStringLoader.LookupString(20117), ResourceStringLoader.LookupString(18154));
		result = result.Replace(ResourceStringLoader.LookupString(20137), ResourceStringLoader.LookupString(18154));

		return result;
	}

	/// <summary>
	/// Applies five replacements in a fixed order; a null value returns null.
	/// </summary>
	internal static string EscapeQuotedText(string value)
	{
		if(value == null)
		{
			return null;
		}

		string result = value.Replace(ResourceStringLoader.LookupString(18095), ResourceStringLoader.LookupString(20141));
		result = result.Replace(ResourceStringLoader.LookupString(17640), ResourceStringLoader.LookupString(20168));
		result = result.Replace(ResourceStringLoader.LookupString(17646), ResourceStringLoader.LookupString(20135));
		result = result.Replace(ResourceStringLoader.LookupString(20147), ResourceStringLoader.LookupString(20145));
		result = result.Replace(ResourceStringLoader.LookupString(18002), ResourceStringLoader.LookupString(20152));

		return result;
	}

	/// <summary>
	/// Reverses EscapeQuotedText using the same five pairs in the same order, with the two sides
	/// swapped.
	/// </summary>
	internal static string UnescapeQuotedText(string value)
	{
		if(value == null)
		{
			return null;
		}

		string result = value.Replace(ResourceStringLoader.LookupString(20141), ResourceStringLoader.LookupString(18095));
		result = result.Replace(ResourceStringLoader.LookupString(20168), ResourceStringLoader.LookupString(17640));
		result = result.Replace(ResourceStringLoader.LookupString(20135), ResourceStringLoader.LookupString(17646));
		result = result.Replace(ResourceStringLoader.LookupString(20145), ResourceStringLoader.LookupString(20147));
		result = result.Replace(ResourceStringLoader.LookupString(20152), ResourceStringLoader.LookupString(18002));

		return result;
	}

	/// <summary>
	/// A lone LF or a lone CR becomes CR LF, while an existing CR LF pair is copied once, since the
	/// index skips its LF.
	/// </summary>
	internal static byte[] NormalizeLineEndings(byte[] data)
	{
		MemoryStream stream = new MemoryStream();

		for(int i = 0; i < data.Length; i++)
		{
			byte current = data[i];

			if(current == 10)
			{
				if(i == 0)
				{
					stream.WriteByte(13);
					stream.WriteByte(10);
				}
				else if(data[i - 1] != 13)
				{
					stream.WriteByte(13);
					stream.WriteByte(10);
				}
				else
				{
					stream.WriteByte(10);
				}
			}
			else if(current == 13)
			{
				if(i == data.Length - 1)
				{
					stream.WriteByte(13);
					stream.WriteByte(10);
				}
				else if(data[i + 1] != 10)
				{
					stream.WriteByte(13);
					stream.WriteByte(10);
				}
				else
				{
					stream.WriteByte(13);
					stream.WriteByte(data[i + 1]);
					i++;
				}
			}
			else
			{
				stream.WriteByte(current);
			}
		}

		// Any two-byte result, whether a single CR LF or content such as "ab", gets a further CR
		// LF appended.
		if(stream.Length == 2)
		{
			stream.WriteByte(13);
			stream.WriteByte(10);
		}

		return stream.ToArray();
	}

	/// <summary>
	/// Removes every CR LF pair, not only one at the end. Example: "a\r\nb" gives "ab". Inputs of
	/// zero or one byte give an empty array.
	/// </summary>
	internal static byte[] NormalizeBodyEnding(byte[] data)
	{
		MemoryStream stream = new MemoryStream(data.Length);

		for(int i = 0; i < data.Length - 1; i++)
		{
			if(data[i] == 13 && data[i + 1] == 10)
			{
				i++;
				continue;
			}

			stream.WriteByte(data[i]);
		}

		// The loop stops before the last byte, so it is written here unless the data ends in CR
		// LF.
		if(data.Length > 1 && (data[data.Length - 2] != 13 || data[data.Length - 1] != 10))
		{
			stream.WriteByte(data[data.Length - 1]);
		}

		return stream.ToArray();
	}

	/// <summary>
	/// Three non-negative random ints, each from 0 to int.MaxValue - 1, joined by the 20173 string.
	/// </summary>
	internal static string GenerateBoundary()
	{
		return string.Concat(new object[] { NextRandomInt(), ResourceStringLoader.LookupString(20173), NextRandomInt(), ResourceStringLoader.LookupString(20173), NextRandomInt() });
	}

	internal static int NextRandomInt()
	{
		return random.Next(int.MaxValue);
	}

	/// <summary>
	/// Returns DateTime.Now when the text has no usable zone separator or Convert.ToDateTime fails.
	/// After a successful parse, a later failure (day-name mismatch, bad sign) returns the parsed
	/// date without zone adjustment, because every exception is swallowed.
	/// </summary>
	internal static DateTime ParseMailDate(string value)
	{
		DateTime date = DateTime.Now;

		// Four regex passes clean the text before splitting; the second turns its matches into the
		// 18154 separator.
		string text = Regex.Replace(value, ResourceStringLoader.LookupString(20189), "");
		text = Regex.Replace(text, ResourceStringLoader.LookupString(20163), ResourceStringLoader.LookupString(18154));
		text = Regex.Replace(text, ResourceStringLoader.LookupString(20184), "");
		text = Regex.Replace(text, ResourceStringLoader.LookupString(20167), "");

		// Only the first comma splits, so the day name is whatever comes before it, and it is
		// compared case-sensitively with the resource names below.
		string[] parts = text.Split(new char[] { ',' }, 2);

		string dayName;

		if(parts.Length == 2)
		{
			dayName = parts[0];
			text = parts[1];
		}
		else
		{
			dayName = "";
		}

		try
		{
			int zoneIndex = text.LastIndexOf(ResourceStringLoader.LookupString(18154));

			// A separator at index 0 or none at all gives no date part, so the FormatException
			// leads to DateTime.Now.
			if(zoneIndex < 1)
			{
				throw new FormatException(ResourceStringLoader.LookupString(20206));
			}

			// The zone is the text after the last separator, and the date part ends at that
			// separator.
			string dateText = text.Substring(0, zoneIndex);
			string zone = text.Substring(zoneIndex + 1);

			// Parsed with the current culture's rules.
			date = Convert.ToDateTime(dateText);

			if(dayName != string.Empty)
			{
				if((date.DayOfWeek == DayOfWeek.Friday && dayName != ResourceStringLoader.LookupString(20210)) ||
					(date.DayOfWeek == DayOfWeek.Monday && dayName != ResourceStringLoader.LookupString(20214)) ||
					(date.DayOfWeek == DayOfWeek.Saturday && dayName != ResourceStringLoader.LookupString(20234)) ||
					(date.DayOfWeek == DayOfWeek.Sunday && dayName != ResourceStringLoader.LookupString(20238)) ||
					(date.DayOfWeek == DayOfWeek.Thursday && dayName != ResourceStringLoader.LookupString(20226)) ||
					(date.DayOfWeek == DayOfWeek.Tuesday && dayName != ResourceStringLoader.LookupString(20230)) ||
					(date.DayOfWeek == DayOfWeek.Wednesday && dayName != ResourceStringLoader.LookupString(20250)))
				{
					throw new FormatException(ResourceStringLoader.LookupString(20254));
				}
			}

			// For a numeric zone, characters 1-2 are hours and 3-4 are minutes. Both are added
			// with the sign opposite to the first character, as for named zones. For example,
			// +0130 subtracts 1 hour and 30 minutes.
			if(Regex.IsMatch(zone, ResourceStringLoader.LookupString(20258)))
			{
				int sign = 0;
				string hours = zone.Substring(1, 2);
				string minutes = zone.Substring(3, 2);

				if(zone.Substring(0, 1) == ResourceStringLoader.LookupString(18081))
				{
					sign = -1;
				}
				else if(zone.Substring(0, 1) == ResourceStringLoader.LookupString(20173))
				{
					sign = 1;
				}
				else
				{
					throw new FormatException(ResourceStringLoader.LookupString(20296));
				}

				date = date.AddHours((double)(sign * Convert.ToInt32(hours)));
				date = date.AddMinutes((double)(sign * Convert.ToInt32(minutes)));
			}
			else
			{
				int zoneHours;

				// Named zones add the table's hours directly; an unknown zone leaves the date
				// unchanged.
				if(zone != null && ZoneHourOffsets.TryGetValue(zone, out zoneHours))
				{
					if(zoneHours != 0)
					{
						date = date.AddHours((double)zoneHours);
					}
				}
			}
		}
		catch(Exception)
		{
		}

		return date;
	}
}
