// Stands in for Limilabs Mail.dll's IMAP and SMTP clients (Limilabs.Client.IMAP.Imap, Flag,
// FolderStatus, MessageInfo, Envelope; Limilabs.Client.SMTP.Smtp, SmtpExtension,
// ISendMessageResult, SendMessageStatus): only what 001's Email2.vb and Limilab.vb call,
// handing the work on to MailKit.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using MailKit;
using MailKit.Search;
using MailKit.Security;
using Limilabs.Mail;

namespace Limilabs.Client
{
    /// <summary>Connect, security and login shared by Imap and Smtp.</summary>
    public abstract class ClientBase
    {
        internal readonly MailService Service;
        private string _host;
        private int _port;

        internal ClientBase(MailService service) { Service = service; }

        /// <summary>A plain connection (StartTLS may follow).</summary>
        public void Connect(string host, int port)
        {
            _host = host; _port = port;
            Service.Connect(host, port, SecureSocketOptions.None);
        }

        /// <summary>A connection encrypted from the start.</summary>
        public void ConnectSSL(string host, int port)
        {
            Service.Connect(host, port, SecureSocketOptions.SslOnConnect);
        }

        /// <summary>Encrypts the plain connection opened by Connect (MailKit negotiates STARTTLS while connecting, so it connects anew).</summary>
        public void StartTLS()
        {
            if (_host == null) throw new InvalidOperationException("Connect first.");
            Service.Disconnect(false);
            Service.Connect(_host, _port, SecureSocketOptions.StartTls);
        }

        /// <summary>Logs in with the strongest mechanism both sides know; a refused login closes the connection.</summary>
        public void UseBestLogin(string user, string password)
        {
            try { Service.Authenticate(user, password); }
            catch { Service.Disconnect(true); throw; }
        }

        public void Close()
        {
            if (Service.IsConnected) Service.Disconnect(true);
        }
    }
}

namespace Limilabs.Client.IMAP
{
    public class Flag
    {
        internal readonly SearchQuery Query;
        private Flag(SearchQuery query) { Query = query; }
        public static Flag Unseen => new Flag(SearchQuery.NotSeen);
        public static Flag All => new Flag(SearchQuery.All);
    }

    public class FolderStatus { }

    public class Envelope { public string MessageID { get; internal set; } }

    public class MessageInfo
    {
        public Envelope Envelope { get; internal set; }
        public long? UID { get; internal set; }
    }

    public class Imap : ClientBase
    {
        private IMailFolder _folder;

        public Imap() : base(new MailKit.Net.Imap.ImapClient(new ProtocolLog())) { }

        private MailKit.Net.Imap.ImapClient Client => (MailKit.Net.Imap.ImapClient)Service;

        private IMailFolder Selected => _folder ?? throw new InvalidOperationException("No folder selected.");

        public FolderStatus Select(string folder) => Select(string.Equals(folder, "INBOX", StringComparison.OrdinalIgnoreCase) ? Client.Inbox : Client.GetFolder(folder));

        private FolderStatus Select(IMailFolder folder)
        {
            folder.Open(FolderAccess.ReadWrite);
            _folder = folder;
            return new FolderStatus();
        }

        public List<long> Search(Flag flag) => Selected.Search(flag.Query).Select(u => (long)u.Id).ToList();

        /// <summary>The raw message; like an IMAP BODY[] fetch it marks the message seen.</summary>
        public byte[] GetMessageByUID(long uid)
        {
            var id = new UniqueId((uint)uid);
            using (var stream = new MemoryStream())
            {
                Selected.GetMessage(id).WriteTo(stream);
                Selected.AddFlags(id, MessageFlags.Seen, true);
                return stream.ToArray();
            }
        }

        public List<MessageInfo> GetMessageInfoByUID(List<long> uids)
        {
            if (uids.Count == 0) return new List<MessageInfo>();
            return Selected.Fetch(uids.Select(u => new UniqueId((uint)u)).ToList(), MessageSummaryItems.Envelope | MessageSummaryItems.UniqueId)
                .Select(s => new MessageInfo { UID = s.UniqueId.Id, Envelope = new Envelope { MessageID = s.Envelope.MessageId } }).ToList();
        }
    }
}

namespace Limilabs.Client.SMTP
{
    public class SmtpExtension
    {
        private readonly string _name;
        internal SmtpExtension(string name) { _name = name; }
        public override string ToString() => _name;
    }

    public enum SendMessageStatus { Success }

    public interface ISendMessageResult { SendMessageStatus Status { get; } }

    internal class SendMessageResult : ISendMessageResult { public SendMessageStatus Status { get; set; } }

    public class Smtp : ClientBase
    {
        public Smtp() : base(new MailKit.Net.Smtp.SmtpClient(new ProtocolLog())) { }

        private MailKit.Net.Smtp.SmtpClient Client => (MailKit.Net.Smtp.SmtpClient)Service;

        /// <summary>The extensions the server named in its EHLO answer; needs a live connection.</summary>
        public List<SmtpExtension> SupportedExtensions()
        {
            if (!Client.IsConnected) throw new InvalidOperationException("Not connected.");
            return Enum.GetValues(typeof(MailKit.Net.Smtp.SmtpCapabilities)).Cast<MailKit.Net.Smtp.SmtpCapabilities>()
                .Where(c => c != MailKit.Net.Smtp.SmtpCapabilities.None && Client.Capabilities.HasFlag(c))
                .Select(c => new SmtpExtension(c.ToString())).ToList();
        }

        /// <summary>Sends to every recipient of the mail; a refusal throws.</summary>
        public ISendMessageResult SendMessage(IMail message)
        {
            Client.Send(((MimeMail)message).Message);
            return new SendMessageResult { Status = SendMessageStatus.Success };
        }
    }
}
