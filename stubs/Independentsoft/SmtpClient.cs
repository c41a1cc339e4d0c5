// Stands in for the Independentsoft e-mail library's Smtp.SmtpClient (not served): hands each call
// on to MailKit's SMTP client.
using MailKit.Security;
using Independentsoft.Email.Mime;

namespace Independentsoft.Email.Smtp
{
    public class SmtpClient
    {
        private readonly string server;
        private readonly int port;
        private readonly MailKit.Net.Smtp.SmtpClient client = new MailKit.Net.Smtp.SmtpClient();

        public SmtpClient(string server, int port)
        {
            this.server = server;
            this.port = port;
        }

        /// <summary>
        /// SSL from the start of the next connection; port 465 always uses it.
        /// </summary>
        public bool EnableSsl { get; set; }

        /// <summary>
        /// Opens the connection; while one is open, a further call keeps it.
        /// </summary>
        public void Connect()
        {
            LicenseChecker.ValidateTrial();
            if (client.IsConnected)
            {
                return;
            }
            client.Connect(server, port, EnableSsl || port == 465 ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);
        }

        /// <summary>
        /// Secures the open connection with STARTTLS. MailKit cannot upgrade a session it has
        /// opened in plain text, so the session is opened again with STARTTLS.
        /// </summary>
        public void StartTls()
        {
            if (!client.IsConnected)
            {
                throw new System.InvalidOperationException("Not connected.");
            }
            client.Disconnect(true);
            client.Connect(server, port, SecureSocketOptions.StartTls);
        }

        public void Login(string username, string password)
        {
            client.Authenticate(username, password);
        }

        /// <summary>
        /// Login uses that mechanism; any other type takes the best one the server offers.
        /// </summary>
        public void Login(string username, string password, AuthenticationType authenticationType)
        {
            if (authenticationType == AuthenticationType.Login)
            {
                client.Authenticate(new SaslMechanismLogin(username, password));
            }
            else
            {
                client.Authenticate(username, password);
            }
        }

        public void Send(Message message)
        {
            client.Send(message.ToMimeMessage());
        }

        public void Disconnect()
        {
            if (client.IsConnected)
            {
                client.Disconnect(true);
            }
        }
    }
}
