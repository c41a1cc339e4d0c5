// Stands in for S22.Imap's ImapClient, AuthMethod and SearchCondition: only what 001's Email.vb
// calls, handing the work on to MailKit. Messages come back as System.Net.Mail.MailMessage.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net.Mail;
using MailKit;
using MailKit.Net.Imap;
using MailKit.Search;
using MailKit.Security;
using MimeKit;

namespace S22.Imap
{
    public enum AuthMethod { Login }

    public class SearchCondition
    {
        internal readonly SearchQuery Query;
        private SearchCondition(SearchQuery query) { Query = query; }
        public static SearchCondition Unseen => new SearchCondition(SearchQuery.NotSeen);
    }

    public class ImapClient : IDisposable
    {
        private readonly MailKit.Net.Imap.ImapClient _client = new MailKit.Net.Imap.ImapClient();

        /// <summary>Connects (SSL from the start when ssl is True) and logs in; throws when either fails.</summary>
        public ImapClient(string hostname, int port, string username, string password, AuthMethod method, bool ssl)
        {
            _client.Connect(hostname, port, ssl ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);
            _client.Authenticate(username, password);
        }

        public bool Authed => _client.IsAuthenticated;

        private IMailFolder Open(string mailbox, FolderAccess access)
        {
            var folder = string.Equals(mailbox, "INBOX", StringComparison.OrdinalIgnoreCase) ? _client.Inbox : _client.GetFolder(mailbox);
            if (folder.Access < access) folder.Open(access);
            return folder;
        }

        public IEnumerable<uint> Search(SearchCondition criteria, string mailbox)
        {
            return Open(mailbox, FolderAccess.ReadOnly).Search(criteria.Query).Select(u => u.Id).ToList();
        }

        /// <summary>The message with its attachments; seen = False leaves it unread.</summary>
        public MailMessage GetMessage(uint uid, bool seen, string mailbox)
        {
            var folder = Open(mailbox, seen ? FolderAccess.ReadWrite : FolderAccess.ReadOnly);
            var mime = folder.GetMessage(new UniqueId(uid));
            if (seen) folder.AddFlags(new UniqueId(uid), MessageFlags.Seen, true);
            return ToMailMessage(mime);
        }

        public IEnumerable<MailMessage> GetMessages(IEnumerable<uint> uids, bool seen, string mailbox)
        {
            return uids.Select(u => GetMessage(u, seen, mailbox)).ToList();
        }

        private static MailMessage ToMailMessage(MimeMessage mime)
        {
            var mail = new MailMessage();
            var from = mime.From.Mailboxes.FirstOrDefault();
            if (from != null) mail.From = new MailAddress(from.Address, from.Name);
            foreach (var m in mime.To.Mailboxes) mail.To.Add(new MailAddress(m.Address, m.Name));
            foreach (var m in mime.Cc.Mailboxes) mail.CC.Add(new MailAddress(m.Address, m.Name));
            foreach (var m in mime.ReplyTo.Mailboxes) mail.ReplyToList.Add(new MailAddress(m.Address, m.Name));
            mail.Subject = mime.Subject ?? "";
            if (mime.MessageId != null) mail.Headers.Add("Message-ID", "<" + mime.MessageId + ">");
            if (mime.HtmlBody != null) { mail.Body = mime.HtmlBody; mail.IsBodyHtml = true; }
            else mail.Body = mime.TextBody ?? "";
            // An attached message is an attachment too: the message as written, under the part's name.
            foreach (var entity in mime.BodyParts.Where(e => e.IsAttachment || e is MessagePart))
            {
                var data = new MemoryStream();
                if (entity is MimePart part) part.Content.DecodeTo(data);
                else if (entity is MessagePart attached) attached.Message?.WriteTo(data);
                else continue;
                data.Position = 0;
                var name = entity.ContentDisposition?.FileName ?? entity.ContentType.Name ?? (entity is MessagePart ? "attachment.eml" : "attachment");
                mail.Attachments.Add(new Attachment(data, name, entity.ContentType.MimeType));
            }
            return mail;
        }

        public void Dispose()
        {
            if (_client.IsConnected) _client.Disconnect(true);
            _client.Dispose();
        }
    }
}
