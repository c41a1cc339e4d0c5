using System;
using System.Linq;
using System.Text;
using System.Threading;
using Independentsoft.Email.Imap;
using Independentsoft.Email.Mime;
using Independentsoft.Email.Smtp;
using Xunit;

namespace Independentsoft.Tests
{
    /// <summary>
    /// Needs the local mail servers (tests/mail/start.sh): SMTP 587 with STARTTLS, IMAP 993 with SSL.
    /// </summary>
    public class MailTests
    {
        private const string User = "isoft1@profiler.test";
        private const string Password = "isoft1pw";

        [Fact]
        public void MessageGoesOutOverSmtpAndComesBackOverImap()
        {
            string subject = "isoft round trip " + Guid.NewGuid().ToString("N");
            string html = "<html><body><p>Grüße</p></body></html>";
            byte[] pdf = Encoding.ASCII.GetBytes("%PDF-1.4 round trip\n%%EOF\n");
            string pdfPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "isoft-" + Guid.NewGuid().ToString("N") + ".pdf");
            System.IO.File.WriteAllBytes(pdfPath, pdf);

            // Built and sent as Messaging's New_EmailISoft does it with AUTH_TYPE "TLS".
            Message message = new Message();
            message.From = new Mailbox(User, "Isoft One");
            message.To.Add(new Mailbox(User, null));
            message.Subject = subject;
            BodyPart body = new BodyPart();
            body.ContentType = new ContentType("text", "html", "utf-8");
            body.ContentTransferEncoding = ContentTransferEncoding.Base64;
            body.Body = html;
            message.BodyParts.Add(body);
            Attachment attachment = new Attachment(pdfPath);
            attachment.ContentType = new ContentType("application", "pdf");
            message.BodyParts.Add(attachment);
            System.IO.File.Delete(pdfPath);

            SmtpClient smtp = new SmtpClient("127.0.0.1", 587);
            smtp.Connect();
            smtp.StartTls();
            smtp.EnableSsl = false;
            smtp.Connect();
            smtp.Login(User, Password);
            smtp.Send(message);
            smtp.Disconnect();

            // Read as Messaging's IMAP_COLLECT and DELETE_EMAIL do.
            ImapClient imap = new ImapClient("127.0.0.1", 993);
            imap.ValidateRemoteCertificate = true;
            imap.Connect();
            imap.Login(User, Password);
            imap.SelectFolder("Inbox");
            Envelope envelope = null;
            for (int i = 0; i < 40 && envelope == null; i++)
            {
                Thread.Sleep(250);
                envelope = imap.ListMessages().FirstOrDefault(e => e.Subject == subject);
            }
            Assert.NotNull(envelope);
            Assert.Equal(User, envelope.From[0].EmailAddress);
            Assert.Equal(User, envelope.To[0].EmailAddress);
            Assert.StartsWith("<", envelope.MessageID);
            Assert.True(Math.Abs((DateTime.Now - envelope.Date).TotalMinutes) < 5);

            Message received = imap.GetMessage(envelope.UniqueID);
            Assert.Equal(subject, received.Subject);
            Assert.Equal(envelope.MessageID, received.MessageID);
            Assert.Equal(html, received.BodyParts[0].Body);
            Assert.Equal(ContentTransferEncoding.Base64, received.BodyParts[0].ContentTransferEncoding);
            Attachment got = Assert.Single(received.GetAttachments());
            Assert.Equal(System.IO.Path.GetFileName(pdfPath), got.GetFileName());
            Assert.Equal("application/pdf", got.ContentType.ToString());

            imap.Delete(envelope.UniqueID);
            imap.Expunge();
            Assert.DoesNotContain(imap.ListMessages(), e => e.UniqueID == envelope.UniqueID);
            imap.Disconnect();
        }
    }
}
