using System;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Independentsoft.Email.Imap;
using Independentsoft.Email.Mime;
using Xunit;

namespace Independentsoft.Tests
{
    public class MimeTests
    {
        private static readonly byte[] PdfBytes = Encoding.ASCII.GetBytes("%PDF-1.4 test\n%%EOF\n");

        [Fact]
        public void MessageFileGivesHeadersAndAttachmentsThatSave()
        {
            string eml = string.Join("\r\n",
                "From: \"Ann Example\" <ann@profiler.test>",
                "To: bob@profiler.test",
                "Subject: =?utf-8?B?UmVwb3J0IMOcYmVyc2ljaHQ=?=",
                "Message-ID: <abc.123@profiler.test>",
                "MIME-Version: 1.0",
                "Content-Type: multipart/mixed; boundary=\"b1\"",
                "",
                "--b1",
                "Content-Type: text/plain; charset=utf-8",
                "",
                "Hello",
                "--b1",
                "Content-Type: application/pdf; name=\"Q1 Report.pdf\"",
                "Content-Disposition: attachment; filename=\"Q1 Report.pdf\"",
                "Content-Transfer-Encoding: base64",
                "",
                Convert.ToBase64String(PdfBytes),
                "--b1",
                "Content-Type: text/plain",
                "Content-Disposition: attachment; filename=notes.txt",
                "",
                "some notes",
                "--b1--",
                "");
            string dir = Path.Combine(Path.GetTempPath(), "isoft-test-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                string file = Path.Combine(dir, "mail.eml");
                File.WriteAllText(file, eml);

                Message message = new Message(file);

                Assert.Equal("ann@profiler.test", message.From.EmailAddress);
                Assert.Equal("Report Übersicht", message.Subject);
                Assert.Equal("<abc.123@profiler.test>", message.MessageID);
                Attachment[] attachments = message.GetAttachments();
                Assert.Equal(new[] { "Q1 Report.pdf", "notes.txt" }, Array.ConvertAll(attachments, a => a.GetFileName()));
                string saved = Path.Combine(dir, "saved.pdf");
                attachments[0].Save(saved);
                Assert.Equal(PdfBytes, File.ReadAllBytes(saved));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        [Fact]
        public void MessageFileGivesAnAttachedMessageAsAnAttachment()
        {
            string file = Path.Combine(Path.GetTempPath(), "isoft-test-" + Guid.NewGuid().ToString("N") + ".eml");
            File.WriteAllText(file, string.Join("\r\n",
                "From: ann@profiler.test",
                "Subject: Fwd: Original",
                "MIME-Version: 1.0",
                "Content-Type: multipart/mixed; boundary=\"b1\"",
                "",
                "--b1",
                "Content-Type: message/rfc822; name=\"original.eml\"",
                "Content-Disposition: attachment; filename=\"original.eml\"",
                "",
                "From: bob@profiler.test",
                "Subject: Original",
                "",
                "First text",
                "--b1--",
                ""));
            try
            {
                Attachment attachment = Assert.Single(new Message(file).GetAttachments());
                Assert.Equal("original.eml", attachment.GetFileName());
                Assert.Equal("Original", new Message(attachment.Data).Subject);
            }
            finally
            {
                File.Delete(file);
            }
        }

        [Fact]
        public void BodyPartCollectionAddOfItselfCopiesItsPartsOnce()
        {
            BodyPartCollection parts = new BodyPartCollection();
            parts.Add(new BodyPart());
            parts.Add(parts);
            Assert.Equal(2, parts.Count);
        }

        [Fact]
        public void ContentTypeParsesQuotedValuesAndFormats()
        {
            ContentType type = new ContentType("text/plain; charset=\"utf-8\"; name=\"a;b.txt\"");
            Assert.Equal("text", type.Type);
            Assert.Equal("plain", type.SubType);
            Assert.Equal("utf-8", type.CharSet);
            Assert.Equal("a;b.txt", type.Parameters["NAME"].Value);

            Assert.Equal("text/html; charset=utf-8", new ContentType("text", "html", "utf-8").ToString());
            Assert.Equal("", new ContentType("text").ToString());
        }

        [Fact]
        public void ContentDispositionParsesAndFormats()
        {
            ContentDisposition disposition = new ContentDisposition("attachment; filename=\"a;b.txt\"; size=12");
            Assert.Equal(ContentDispositionType.Attachment, disposition.Type);
            Assert.Equal("a;b.txt", disposition.Parameters["filename"].Value);
            Assert.Equal("12", disposition.Parameters["size"].Value);
            Assert.Equal("attachment; filename=\"a;b.txt\"; size=12", disposition.ToString());
            Assert.Equal("inline", new ContentDisposition().ToString());
        }

        [Fact]
        public void ParameterValuesWithSpacesOrSeparatorsAreWrittenQuoted()
        {
            Assert.Equal("attachment; filename=\"Q1 Report.pdf\"", new ContentDisposition("attachment; filename=\"Q1 Report.pdf\"").ToString());
            Assert.Equal("application/pdf; name=\"a;b.pdf\"", new ContentType("application/pdf; name=\"a;b.pdf\"").ToString());
        }

        [Fact]
        public void MailboxFormatsNameAndAddress()
        {
            Assert.Equal("\"Ann Example\" <ann@profiler.test>", new Mailbox("ann@profiler.test", "Ann Example").ToString());
            Assert.Equal("<ann@profiler.test>", new Mailbox("ann@profiler.test", null).ToString());
        }

        [Fact]
        public void EnvelopeAddressWithoutMailboxOrHostGivesNoMailbox()
        {
            Assert.Empty(Envelope.ParseMailboxList("NIL NIL \"undisclosed-recipients\" NIL"));
            Assert.Empty(Envelope.ParseMailboxList("NIL NIL NIL NIL"));
            Mailbox ann = Assert.Single(Envelope.ParseMailboxList("\"Ann\" NIL \"ann\" \"profiler.test\""));
            Assert.Equal("ann@profiler.test", ann.EmailAddress);
        }

        [Fact]
        public void FolderNameWithSpaceBetweenNonAsciiRunsEncodes()
        {
            Assert.Equal("Caf&AOk- &ANY-kologie", Folder.EncodeMailboxName("Café Ökologie"));
            Assert.Equal("Café Ökologie", Folder.DecodeMailboxName("Caf&AOk- &ANY-kologie"));
        }

        [Fact]
        public void FlagListDropsTheBackslashOfSystemFlags()
        {
            Assert.Equal(new[] { "Seen", "Deleted", "$Label1" }, new FlagList("\\Seen \\Deleted $Label1").Flags);
        }

        [Fact]
        public void SearchCriteriaBuildsCommandText()
        {
            SearchCriteria criteria = new SearchCriteria();
            criteria.From = "ann@profiler.test";
            criteria.Add(LogicalOperator.Or);
            criteria.Add("(FLAGGED UNSEEN)");
            criteria.Subject = "Quarterly \"Q1\" report";
            criteria.Since = new DateTime(2024, 3, 5);
            Assert.Equal("FROM \"ann@profiler.test\" OR (FLAGGED UNSEEN) SUBJECT \"Quarterly \\\"Q1\\\" report\" SINCE 05-Mar-2024",
                Regex.Replace(criteria.ToString(), " +", " "));

            Assert.Throws<ArgumentException>(() => criteria.Subject = "a\r\nDELETE x");
        }

        [Fact]
        public void MimeValueConverterFallsBackToDefaults()
        {
            Assert.Equal(ContentTransferEncoding.Base64, MimeValueConverter.ParseContentTransferEncoding("BASE64"));
            Assert.Equal(ContentTransferEncoding.SevenBit, MimeValueConverter.ParseContentTransferEncoding(" base64"));
            Assert.Equal(ContentTransferEncoding.SevenBit, MimeValueConverter.ParseContentTransferEncoding(null));
            Assert.Equal(ContentDispositionType.Inline, MimeValueConverter.ParseContentDispositionType(" Inline "));
            Assert.Equal(ContentDispositionType.Attachment, MimeValueConverter.ParseContentDispositionType(null));
            Assert.Equal(HeaderEncoding.QuotedPrintable, MimeValueConverter.ParseHeaderEncoding("q"));
            Assert.Equal(HeaderEncoding.Binary, MimeValueConverter.ParseHeaderEncoding(null));
            Assert.Equal(StandardHeader.ContentLength, MimeValueConverter.ParseStandardHeader("from"));
            Assert.Equal("", MimeValueConverter.GetHeaderName(StandardHeader.ContentLength));
        }
    }
}
