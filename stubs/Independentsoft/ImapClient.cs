// Stands in for the Independentsoft e-mail library's Imap.ImapClient (not served): hands each call
// on to MailKit's IMAP client.
using System.Collections.Generic;
using MailKit;
using MailKit.Net.Imap;
using MailKit.Security;
using Independentsoft.Email.Mime;

namespace Independentsoft.Email.Imap
{
    public class ImapClient
    {
        private readonly string server;
        private readonly int port;
        private readonly MailKit.Net.Imap.ImapClient client = new MailKit.Net.Imap.ImapClient();
        private IMailFolder folder;

        public ImapClient(string server, int port)
        {
            this.server = server;
            this.port = port;
        }

        public bool ValidateRemoteCertificate { get; set; } = true;

        /// <summary>
        /// Port 993 is SSL from the start; any other port is a plain connection.
        /// </summary>
        public void Connect()
        {
            LicenseChecker.ValidateTrial();
            if (!ValidateRemoteCertificate)
            {
                client.ServerCertificateValidationCallback = (sender, certificate, chain, errors) => true;
            }
            client.Connect(server, port, port == 993 ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);
        }

        public void Login(string username, string password)
        {
            client.Authenticate(username, password);
        }

        public void SelectFolder(string name)
        {
            folder = client.GetFolder(name);
            folder.Open(FolderAccess.ReadWrite);
        }

        public Envelope[] ListMessages()
        {
            List<Envelope> envelopes = new List<Envelope>();
            foreach (IMessageSummary summary in folder.Fetch(0, -1, MessageSummaryItems.UniqueId | MessageSummaryItems.Envelope))
            {
                Envelope envelope = new Envelope();
                envelope.UniqueIdValue = (int)summary.UniqueId.Id;
                envelope.SubjectText = summary.Envelope.Subject;
                envelope.SentDate = summary.Envelope.Date.HasValue ? summary.Envelope.Date.Value.LocalDateTime : default(System.DateTime);
                // The message id as the header gives it, in angle brackets.
                envelope.MessageIdText = summary.Envelope.MessageId == null ? null : "<" + summary.Envelope.MessageId + ">";
                foreach (MimeKit.MailboxAddress address in summary.Envelope.From.Mailboxes)
                {
                    envelope.FromList.Add(new Mailbox(address.Address, address.Name));
                }
                foreach (MimeKit.MailboxAddress address in summary.Envelope.To.Mailboxes)
                {
                    envelope.ToList.Add(new Mailbox(address.Address, address.Name));
                }
                envelopes.Add(envelope);
            }
            return envelopes.ToArray();
        }

        public Message GetMessage(int uniqueID)
        {
            return new Message(folder.GetMessage(new UniqueId((uint)uniqueID)));
        }

        /// <summary>
        /// Flags the message as deleted; Expunge removes it.
        /// </summary>
        public void Delete(int uniqueID)
        {
            folder.AddFlags(new UniqueId((uint)uniqueID), MessageFlags.Deleted, true);
        }

        public void Expunge()
        {
            folder.Expunge();
        }

        public void Disconnect()
        {
            client.Disconnect(true);
        }
    }
}
