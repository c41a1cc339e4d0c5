/*
 * Translates between MIME header text and the library's enums: encoded-word letters,
 * Content-Transfer-Encoding tokens, Content-Disposition types and standard header names. The parse
 * methods fall back to a default enum value for null or unrecognised input instead of throwing.
 * The format methods and GetHeaderName give the text written for a value. Header and
 * HeaderCollection call GetHeaderName so that a StandardHeader value and its string name refer to
 * the same header.
 */
using System;
using Independentsoft.Email.Mime;

internal class MimeValueConverter
{
    internal static HeaderEncoding ParseHeaderEncoding(string e)
	{
		if (e == null)
		{
			return HeaderEncoding.Binary;
		}
		// Upper-casing means "q" is also accepted; "B", null and every other letter map to Binary.
		e = e.ToUpper();
		if (e == "Q")
		{
			return HeaderEncoding.QuotedPrintable;
		}
		return HeaderEncoding.Binary;
	}

    /// <summary>
    /// Writes "B" for every value except QuotedPrintable, so Binary round-trips through
    /// ParseHeaderEncoding.
    /// </summary>
    internal static string FormatHeaderEncoding(HeaderEncoding e)
	{
		if (HeaderEncoding.QuotedPrintable == e)
		{
			return "Q";
		}
		return "B";
	}

    internal static ContentTransferEncoding ParseContentTransferEncoding(string e)
	{
		if (e == null)
		{
			return ContentTransferEncoding.SevenBit;
		}
		// The token is lowercased but not trimmed, so "Base64" matches while " base64" with a
		// leading space falls through to SevenBit, the same result as null or an unknown token.
		string s = e.ToLower();
		if (s == "base64")
		{
			return ContentTransferEncoding.Base64;
		}
		if (s == "quoted-printable")
		{
			return ContentTransferEncoding.QuotedPrintable;
		}
		if (s == "8bit")
		{
			return ContentTransferEncoding.EightBit;
		}
		if (s == "binary")
		{
			return ContentTransferEncoding.Binary;
		}
		return ContentTransferEncoding.SevenBit;
	}

	internal static string FormatContentTransferEncoding(ContentTransferEncoding e)
	{
		switch (e)
		{
			// Any value other than the four listed, SevenBit among them, takes its text from the
			// resource table entry.
			default:
				return ResourceStringLoader.LookupString(17320);
			case ContentTransferEncoding.Base64:
				return "base64";
			case ContentTransferEncoding.QuotedPrintable:
				return "quoted-printable";
			case ContentTransferEncoding.EightBit:
				return "8bit";
			case ContentTransferEncoding.Binary:
				return "binary";
		}
	}

	internal static string FormatContentDispositionType(ContentDispositionType e)
	{
		if (ContentDispositionType.Inline == e)
		{
			return "inline";
		}
		return "attachment";
	}

    internal static ContentDispositionType ParseContentDispositionType(string e)
	{
		if (e == null)
		{
			return ContentDispositionType.Attachment;
		}
		// Unlike the transfer-encoding parser, this one trims, so " INLINE " gives Inline;
		// anything else, null included, is Attachment.
		e = e.ToLower().Trim();
		if (e == "inline")
		{
			return ContentDispositionType.Inline;
		}
		return ContentDispositionType.Attachment;
	}

	internal static string GetHeaderName(StandardHeader e)
	{
		// Names are written in the exact spelling the parser expects, such as "CC" and
		// "Message-Id", so ParseStandardHeader(GetHeaderName(x)) returns x for every listed value.
		switch (e)
		{
			case StandardHeader.ResentDate:
				return "Resent-Date";
			case StandardHeader.ResentFrom:
				return "Resent-From";
			case StandardHeader.ResentSender:
				return "Resent-Sender";
		}
		if (e == StandardHeader.ResentTo)
		{
			return "Resent-To";
		}
		if (e == StandardHeader.ResentCc)
		{
			return "Resent-CC";
		}
		if (e == StandardHeader.ResentBcc)
		{
			return "Resent-BCC";
		}
		if (e == StandardHeader.ResentMessageID)
		{
			return "Resent-Message-Id";
		}
		if (e == StandardHeader.From)
		{
			return "From";
		}
		if (e == StandardHeader.Sender)
		{
			return "Sender";
		}
		if (e == StandardHeader.ReplyTo)
		{
			return "Reply-To";
		}
		if (e == StandardHeader.To)
		{
			return "To";
		}
		if (e == StandardHeader.Cc)
		{
			return "CC";
		}
		if (e == StandardHeader.Bcc)
		{
			return "BCC";
		}
		if (e == StandardHeader.MessageID)
		{
			return "Message-Id";
		}
		if (e == StandardHeader.InReplyTo)
		{
			return "In-Reply-To";
		}
		if (e == StandardHeader.References)
		{
			return "References";
		}
		if (e == StandardHeader.Subject)
		{
			return "Subject";
		}
		if (e == StandardHeader.Comments)
		{
			return "Comments";
		}
		if (e == StandardHeader.Keywords)
		{
			return "Keywords";
		}
		if (e == StandardHeader.Date)
		{
			return "Date";
		}
		if (e == StandardHeader.ReturnPath)
		{
			return "Return-Path";
		}
		if (e == StandardHeader.Received)
		{
			return "Received";
		}
		if (e == StandardHeader.MimeVersion)
		{
			return "MIME-Version";
		}
		if (e == StandardHeader.ContentType)
		{
			return "Content-Type";
		}
		if (e == StandardHeader.ContentID)
		{
			return "Content-Id";
		}
		if (e == StandardHeader.ContentTransferEncoding)
		{
			return "Content-Transfer-Encoding";
		}
		if (e == StandardHeader.ContentDescription)
		{
			return "Content-Description";
		}
		if (e == StandardHeader.ContentDisposition)
		{
			return "Content-Disposition";
		}
		if (e == StandardHeader.ContentLocation)
		{
			return "Content-Location";
		}
		// Any value not listed above, ContentLength among them, yields an empty name.
		return "";
	}

	internal static StandardHeader ParseStandardHeader(string e)
	{
		// Matching is exact and case-sensitive, so "Cc" or "message-id" are not recognised here,
		// even though HeaderCollection looks names up case-insensitively.
		switch (e)
		{
			case "Resent-Date":
				return StandardHeader.ResentDate;
			case "Resent-From":
				return StandardHeader.ResentFrom;
			case "Resent-Sender":
				return StandardHeader.ResentSender;
		}
		switch (e)
		{
			case "Resent-To":
				return StandardHeader.ResentTo;
			case "Resent-CC":
				return StandardHeader.ResentCc;
			case "Resent-BCC":
				return StandardHeader.ResentBcc;
			case "Resent-Message-Id":
				return StandardHeader.ResentMessageID;
			case "From":
				return StandardHeader.From;
			case "Sender":
				return StandardHeader.Sender;
			case "Reply-To":
				return StandardHeader.ReplyTo;
			case "To":
				return StandardHeader.To;
			case "CC":
				return StandardHeader.Cc;
			case "BCC":
				return StandardHeader.Bcc;
			case "Message-Id":
				return StandardHeader.MessageID;
			case "In-Reply-To":
				return StandardHeader.InReplyTo;
			case "References":
				return StandardHeader.References;
			case "Subject":
				return StandardHeader.Subject;
			case "Comments":
				return StandardHeader.Comments;
			case "Keywords":
				return StandardHeader.Keywords;
			case "Date":
				return StandardHeader.Date;
			case "Return-Path":
				return StandardHeader.ReturnPath;
			case "Received":
				return StandardHeader.Received;
			case "MIME-Version":
				return StandardHeader.MimeVersion;
			case "Content-Type":
				return StandardHeader.ContentType;
			case "Content-Id":
				return StandardHeader.ContentID;
			case "Content-Transfer-Encoding":
				return StandardHeader.ContentTransferEncoding;
			case "Content-Description":
				return StandardHeader.ContentDescription;
			case "Content-Disposition":
				return StandardHeader.ContentDisposition;
			case "Content-Location":
				return StandardHeader.ContentLocation;
		}
		// Unmatched names, null, and the empty string that GetHeaderName returns all end here, so
		// ContentLength also serves as the fallback.
		return StandardHeader.ContentLength;
	}
}
