// Stands in for the Independentsoft e-mail library's Mime.Message (not served): parses a message
// with MimeKit, or builds one in code and turns it into a MimeKit message for sending.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using MimeKit;

namespace Independentsoft.Email.Mime
{
    public class Message
    {
        private readonly MailboxCollection to = new MailboxCollection();
        private readonly BodyPartCollection bodyParts = new BodyPartCollection();
        private readonly MimeMessage parsed;

        public Message()
        {
        }

        public Message(string file) : this(MimeMessage.Load(file))
        {
        }

        public Message(byte[] bytes) : this(MimeMessage.Load(new MemoryStream(bytes)))
        {
        }

        internal Message(MimeMessage mime)
        {
            parsed = mime;
            Date = mime.Date.LocalDateTime;
            foreach (MailboxAddress address in mime.From.Mailboxes)
            {
                From = new Mailbox(address.Address, address.Name);
                break;
            }
            foreach (MailboxAddress address in mime.To.Mailboxes)
            {
                to.Add(new Mailbox(address.Address, address.Name));
            }
            Subject = mime.Subject;
            // The header's own text, angle brackets included.
            MessageID = mime.Headers[HeaderId.MessageId]?.Trim();

            foreach (MimeEntity entity in mime.BodyParts)
            {
                // An attached message is an attachment: the message as written, under the part's name.
                if (entity is MessagePart attached)
                {
                    MemoryStream message = new MemoryStream();
                    attached.Message?.WriteTo(message);
                    string name = attached.ContentDisposition?.FileName ?? attached.ContentType.Name ?? "attachment.eml";
                    bodyParts.Add(new BodyPart(new Attachment(name, message.ToArray(), new ContentType("message", "rfc822"))));
                    continue;
                }
                MimePart part = entity as MimePart;
                if (part == null)
                {
                    continue;
                }
                ContentType contentType = new ContentType(part.ContentType.MediaType, part.ContentType.MediaSubtype, part.ContentType.Charset);
                if (part.IsAttachment || part.FileName != null)
                {
                    MemoryStream data = new MemoryStream();
                    part.Content?.DecodeTo(data);
                    bodyParts.Add(new BodyPart(new Attachment(part.FileName, data.ToArray(), contentType)));
                }
                else
                {
                    bodyParts.Add(new BodyPart
                    {
                        ContentType = contentType,
                        ContentTransferEncoding = MimeValueConverter.ParseContentTransferEncoding(part.Headers[HeaderId.ContentTransferEncoding]?.Trim()),
                        Body = (part as TextPart)?.Text
                    });
                }
            }
        }

        public Mailbox From { get; set; }

        public MailboxCollection To
        {
            get { return to; }
        }

        public string Subject { get; set; }

        public string MessageID { get; private set; }

        public DateTime Date { get; private set; }

        public BodyPartCollection BodyParts
        {
            get { return bodyParts; }
        }

        public Attachment[] GetAttachments()
        {
            List<Attachment> attachments = new List<Attachment>();
            foreach (BodyPart part in bodyParts)
            {
                if (part.Attachment != null)
                {
                    attachments.Add(part.Attachment);
                }
            }
            return attachments.ToArray();
        }

        // Writes the message as an .eml file: a parsed message as it came, else the one built in code.
        public void Save(string file)
        {
            (parsed ?? ToMimeMessage()).WriteTo(file);
        }

        internal MimeMessage ToMimeMessage()
        {
            MimeMessage mime = new MimeMessage();
            if (From != null)
            {
                mime.From.Add(new MailboxAddress(From.Name, From.EmailAddress));
            }
            foreach (Mailbox mailbox in to)
            {
                mime.To.Add(new MailboxAddress(mailbox.Name, mailbox.EmailAddress));
            }
            mime.Subject = Subject;

            Multipart mixed = new Multipart("mixed");
            foreach (BodyPart part in bodyParts)
            {
                mixed.Add(ToMimePart(part));
            }
            mime.Body = mixed.Count == 1 ? mixed[0] : mixed;
            return mime;
        }

        private static MimePart ToMimePart(BodyPart part)
        {
            ContentType contentType = part.ContentType ?? new ContentType("text", "plain", "utf-8");
            MimePart mimePart = new MimePart(MimeKit.ContentType.Parse(contentType.ToString()));
            byte[] data;
            if (part.Attachment != null)
            {
                data = part.Attachment.Data;
                mimePart.FileName = part.Attachment.GetFileName();
            }
            else
            {
                data = Encoding.GetEncoding(contentType.CharSet ?? "utf-8").GetBytes(part.Body ?? "");
            }
            mimePart.Content = new MimeContent(new MemoryStream(data));
            mimePart.ContentTransferEncoding = (ContentEncoding)System.Enum.Parse(typeof(ContentEncoding), part.ContentTransferEncoding.ToString());
            return mimePart;
        }
    }
}
