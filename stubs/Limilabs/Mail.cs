// Stands in for Limilabs Mail.dll's mail model (Limilabs.Mail.IMail, MailBuilder, Log;
// Limilabs.Mail.Headers.MailAddress, MailBox; Limilabs.Mail.MIME.MimeData;
// Limilabs.Mail.MSG.MsgConverter): only what 001's Email2.vb and Limilab.vb call, handing the
// work on to MimeKit (and MsgReader for Outlook .msg files).
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using MailKit;
using MimeKit;
using Limilabs.Mail.Headers;
using Limilabs.Mail.MIME;

namespace Limilabs.Mail
{
    /// <summary>The protocol lines of every client, while Enabled.</summary>
    public static class Log
    {
        public static bool Enabled { get; set; }
        public static event Action<string> WriteLine;

        internal static void Write(string line)
        {
            if (Enabled) WriteLine?.Invoke(line);
        }
    }

    /// <summary>Hands MailKit's protocol traffic to Log line by line, with passwords masked.</summary>
    internal class ProtocolLog : IProtocolLogger
    {
        public IAuthenticationSecretDetector AuthenticationSecretDetector { get; set; }
        public void LogConnect(Uri uri) => Log.Write("Connecting to " + uri);
        public void LogClient(byte[] buffer, int offset, int count) => Write("C: ", buffer, offset, count);
        public void LogServer(byte[] buffer, int offset, int count) => Write("S: ", buffer, offset, count);
        public void Dispose() { }

        private void Write(string prefix, byte[] buffer, int offset, int count)
        {
            var copy = new byte[count];
            Array.Copy(buffer, offset, copy, 0, count);
            foreach (var secret in AuthenticationSecretDetector?.DetectSecrets(buffer, offset, count) ?? new List<AuthenticationSecret>())
                for (int i = 0; i < secret.Length; i++) copy[secret.StartIndex - offset + i] = (byte)'*';
            foreach (var line in Encoding.UTF8.GetString(copy).Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries))
                Log.Write(prefix + line);
        }
    }

    public interface IMail
    {
        IList<MailBox> From { get; }
        IList<MailAddress> To { get; }
        string MessageID { get; }
        IList<MimeData> Attachments { get; }
        void RemoveAttachments();
        void Save(string path);
        byte[] Render();
    }

    internal class MimeMail : IMail
    {
        internal readonly MimeMessage Message;
        internal MimeMail(MimeMessage message) { Message = message; }

        public IList<MailBox> From => Message.From.Mailboxes.Select(m => new MailBox(m.Address, m.Name)).ToList();
        public IList<MailAddress> To => Message.To.Select(MailAddress.From).ToList();
        public string MessageID => Message.MessageId;
        public IList<MimeData> Attachments => Message.Attachments.Select(a => new MimeData(a)).ToList();

        public void RemoveAttachments() => Strip(Message.Body);

        private static void Strip(MimeEntity entity)
        {
            if (entity is Multipart multipart)
                foreach (var child in multipart.ToList())
                    if (child.IsAttachment) multipart.Remove(child); else Strip(child);
        }

        public void Save(string path) => Message.WriteTo(path);

        public byte[] Render()
        {
            using (var stream = new MemoryStream()) { Message.WriteTo(stream); return stream.ToArray(); }
        }
    }

    public class MailBuilder
    {
        public IList<MailBox> From { get; } = new List<MailBox>();
        public IList<MailAddress> To { get; } = new List<MailAddress>();
        public string Subject { get; set; }
        public string Text { get; set; }
        public string Html { get; set; }
        private readonly BodyBuilder _body = new BodyBuilder();

        public void AddAttachment(string path) => _body.Attachments.Add(path);

        public IMail Create()
        {
            _body.TextBody = Text;
            _body.HtmlBody = Html;
            var message = new MimeMessage { Subject = Subject ?? "", Body = _body.ToMessageBody() };
            message.From.AddRange(From.Select(m => new MailboxAddress(m.Name, m.Address)));
            message.To.AddRange(To.SelectMany(a => a.GetMailboxes()).Select(m => new MailboxAddress(m.Name, m.Address)));
            message.MessageId = MimeKit.Utils.MimeUtils.GenerateMessageId();
            return new MimeMail(message);
        }

        public IMail CreateFromEml(byte[] eml)
        {
            using (var stream = new MemoryStream(eml)) return new MimeMail(MimeMessage.Load(stream));
        }

        public IMail CreateFromEmlFile(string path) => new MimeMail(MimeMessage.Load(path));
    }
}

namespace Limilabs.Mail.Headers
{
    /// <summary>One address of a To or Cc header: a mailbox, or a group of them.</summary>
    public class MailAddress
    {
        private readonly List<MailBox> _mailboxes;
        internal MailAddress(List<MailBox> mailboxes) { _mailboxes = mailboxes; }

        public IList<MailBox> GetMailboxes() => _mailboxes ?? new List<MailBox> { (MailBox)this };

        internal static MailAddress From(InternetAddress address) => address is GroupAddress group
            ? new MailAddress(group.Members.Mailboxes.Select(m => new MailBox(m.Address, m.Name)).ToList())
            : new MailBox(((MailboxAddress)address).Address, address.Name);
    }

    public class MailBox : MailAddress
    {
        public MailBox(string address) : this(address, null) { }
        public MailBox(string address, string name) : base(null) { Address = address; Name = name; }
        public string Address { get; }
        public string Name { get; }
    }
}

namespace Limilabs.Mail.MIME
{
    /// <summary>An attachment of a mail.</summary>
    public class MimeData
    {
        private readonly MimeEntity _entity;
        internal MimeData(MimeEntity entity) { _entity = entity; }

        /// <summary>The attachment's file name with the characters a file name can't hold replaced by "_".</summary>
        public string SafeFileName
        {
            get
            {
                var name = _entity.ContentDisposition?.FileName ?? _entity.ContentType.Name;
                if (string.IsNullOrWhiteSpace(name)) name = "attachment";
                foreach (var c in Path.GetInvalidFileNameChars().Concat(new[] { '\\', '/', ':' })) name = name.Replace(c, '_');
                return name;
            }
        }

        public void Save(string path)
        {
            using (var stream = File.Create(path))
            {
                if (_entity is MimePart part) part.Content.DecodeTo(stream);
                else ((MessagePart)_entity).Message.WriteTo(stream);
            }
        }
    }
}

namespace Limilabs.Mail.MSG
{
    /// <summary>Reads an Outlook .msg file into a mail.</summary>
    public class MsgConverter : IDisposable
    {
        private readonly MsgReader.Outlook.Storage.Message _msg;

        public MsgConverter(string path) { _msg = new MsgReader.Outlook.Storage.Message(path, FileAccess.Read); }

        public IMail CreateMessage()
        {
            var message = new MimeMessage { Subject = _msg.Subject ?? "" };
            if (_msg.Sender?.Email != null) message.From.Add(new MailboxAddress(_msg.Sender.DisplayName, _msg.Sender.Email));
            foreach (var r in _msg.Recipients.Where(r => r.Email != null))
            {
                var list = r.Type == MsgReader.Outlook.RecipientType.Cc ? message.Cc : r.Type == MsgReader.Outlook.RecipientType.Bcc ? message.Bcc : message.To;
                list.Add(new MailboxAddress(r.DisplayName, r.Email));
            }
            if (_msg.SentOn.HasValue) message.Date = _msg.SentOn.Value;
            if (!string.IsNullOrEmpty(_msg.Id)) message.MessageId = _msg.Id.Trim('<', '>', ' ');
            var body = new BodyBuilder { TextBody = _msg.BodyText, HtmlBody = _msg.BodyHtml };
            foreach (var a in _msg.Attachments.OfType<MsgReader.Outlook.Storage.Attachment>())
                body.Attachments.Add(a.FileName, a.Data);
            message.Body = body.ToMessageBody();
            return new MimeMail(message);
        }

        public void Dispose() => _msg.Dispose();
    }
}
