/*
 * Implements a POP3 mail client over a TcpClient, optionally wrapped in SSL/TLS, that logs in,
 * lists, fetches, inspects and deletes messages on a server. Connect must run first: it opens the
 * socket, sets the shared stream field, reads the greeting and saves any APOP timestamp for Apop.
 * Every public operation sends one command through SendCommand and SendData, then reads the reply
 * with ReadLine or a raw read loop. Any reply starting with the failure marker from resource 18665
 * becomes a Pop3Exception. StartTls can swap the stream in place, and Disconnect sends QUIT and
 * always closes the socket and logger.
 */
using Independentsoft.Email.Mime;
using System;
using System.Collections;
using System.IO;
using System.Net.Security;
using System.Net.Sockets;
using System.Text;


namespace Independentsoft.Email.Pop3
{
    public class Pop3Client
    {
        private String server;
        private int port;
        /// <summary>
        /// Holds the angle-bracketed timestamp taken from the server greeting by Connect; stays
        /// null if the greeting has none, which makes Apop throw.
        /// </summary>
        private String apop;

        private TcpClient client;
        private Logger logger;
        /// <summary>
        /// The stream that every read and write goes through: the raw network stream, or an
        /// SslStream after Connect with SSL or after StartTls; it is null until Connect runs, and
        /// SendData checks for that.
        /// </summary>
        private Stream stream;
        private bool enableSsl;
        /// <summary>
        /// Zero or less means the stream's default read timeout is kept; Connect applies only
        /// positive values, in milliseconds.
        /// </summary>
        private int readTimeout = 0;
        /// <summary>
        /// When false, both Connect and StartTls build their SslStream with
        /// ValidateServerCertificate as the validation callback.
        /// </summary>
        private bool validateRemoteCertificate = true;

        public String Server
        {
            get { return server; }
            set { server = value; }
        }

        public int Port
        {
            get { return port; }
            set { port = value; }
        }

        public Logger Logger 
        { 
            get{ return logger; }
            set{ logger = value; }
             
        }

        /// <summary>
		/// Indicates whether to use Secure Sockets Layer (SSL) for connection.
		/// </summary>
		public bool EnableSsl 
		{ 
			get{ return enableSsl; }
			set{ enableSsl = value; } 
		}

        public bool ValidateRemoteCertificate
        {
            get { return validateRemoteCertificate; }
            set { validateRemoteCertificate = value; }
        }

        public int ReadTimeout
        {
            get { return readTimeout; }
            set { readTimeout = value; }
        }

        /// <summary>
        /// Leaves server null and port 0, so Server and Port must be set before Connect, which does
        /// not check them.
        /// </summary>
        public Pop3Client()
        {
        }

        /// <summary>
        /// Uses 110, the standard plain POP3 port; use the two-argument form for 995 or other
        /// ports.
        /// </summary>
        public Pop3Client(String server) : this(server, 110)
        {
        }

        /// <summary>
        /// Only this constructor checks the port range; the Port setter accepts any value.
        /// </summary>
        public Pop3Client(String server, int port)        
        {
            if(port < 1 || port > 65535)
            {
                throw new System.ArgumentException("Invalid port");
            }

            this.server = server;
            this.port = port;
        }
        
        public String Connect()
        {
            LicenseChecker.ValidateTrial();

            if (logger != null)
            {
                logger.Open();
            }

            // Port 995 is the standard POP3-over-SSL port, so SSL is switched on even if EnableSsl
            // was left false.
            if (port == 995)
            {
                enableSsl = true;
            }

            client = new TcpClient();
            client.Connect(server, port);

            if (enableSsl)
            {
                SslStream sslStream = null;

                // Without a callback, SslStream applies the default certificate checks, and
                // AuthenticateAsClient throws if they fail; the server name is passed as the
                // expected host name.
                if (validateRemoteCertificate)
                {
                    sslStream = new SslStream(client.GetStream());
                    sslStream.AuthenticateAsClient(server);
                }
                else
                {
                    sslStream = new SslStream(client.GetStream(), false, new RemoteCertificateValidationCallback( ValidateServerCertificate ));
                    sslStream.AuthenticateAsClient(server);
                }

                this.stream = sslStream;
            }
            else
            {
                this.stream = client.GetStream();
            }            

            // Set after the SSL wrap so the timeout lands on the stream that ReadLine and
            // GetMessageBytes actually read from.
            if(readTimeout > 0)
            {
                stream.ReadTimeout = readTimeout;
            }

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(4));
            }

            // Drops the first four characters of the reply (status word and space) and keeps the
            // rest as the greeting text returned to the caller.
            String returnLine = line.Substring(4);
            
            returnLine = returnLine.Trim();

            // Takes the last '<' and '>' pair inclusive, for example "ready <12.34@host>" gives
            // "<12.34@host>" as the APOP timestamp.
            int startIndex = returnLine.LastIndexOf("<");
            int endIndex = returnLine.LastIndexOf(">");

            if (startIndex > -1 && endIndex > -1)
            {
                apop = returnLine.Substring(startIndex, endIndex - startIndex + 1);
            }

            return returnLine;
        }
        /// <summary>
        /// Callback used only when ValidateRemoteCertificate is false; it returns true for every
        /// certificate, so the handshake goes on whatever the policy errors are.
        /// </summary>
        private bool ValidateServerCertificate(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return true;
        }

        public void Disconnect()
        {
            // The finally block closes the socket and logger even when QUIT cannot be sent or the
            // server answers with a failure, which is rethrown after the cleanup.
            try
            {
                SendCommand(PopCommand.QUIT);
                
                string line = ReadLine();
                if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
                {
                    throw new Pop3Exception(line.Substring(4));
                }
            }
            finally
            {
                if (client != null)
                {
                    client.Close();
                }

                if (logger != null)
                {
                    logger.Close();
                }
            }
        }

        /// <summary>
        /// Performs plain text authentication.
        /// </summary>
        public void Login(String username, String password)
        {
            // AuthenticationType.None here means the USER/PASS exchange, not skipping
            // authentication.
            Login(username, password, AuthenticationType.None);
        }

        /// <summary>
        /// Performs authentication.
        /// </summary>
        public void Login(String username, String password, AuthenticationType authenticationType)
        {
            // Any AuthenticationType value not matched below sends nothing and returns silently.
            if (authenticationType == AuthenticationType.Plain)
            {
                LoginPlain(username, password);
            }
            else if (authenticationType == AuthenticationType.Login)
            {
                LoginLogin(username, password);
            }
            else if (authenticationType == AuthenticationType.CramMD5)
            {
                LoginCramMD5(username, password);
            }
            else if (authenticationType == AuthenticationType.None)
            {
                LoginNone(username, password);
            }            
        }

        /// <summary>
        /// Sends the name and password as two separate commands; SendCommand masks the PASS line in
        /// the log.
        /// </summary>
        private void LoginNone(String username, String password)
        {
            SendCommand(PopCommand.USER, username);

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            SendCommand(PopCommand.PASS, password);

            line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }
        }

        /// <summary>
        /// SASL PLAIN: the server's reply to AUTH PLAIN is checked, then a single base64 line
        /// carrying both credentials is sent, masked in the log.
        /// </summary>
        private void LoginPlain(String username, String password)
        {
            SendCommand(PopCommand.AUTH, "PLAIN");
            
            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(4));
            }

            ASCIIEncoding ascii = new ASCIIEncoding();

            // Name and password go in one blob, each after a NUL.
            byte[] returnBytes = ascii.GetBytes("\0" + username + "\0" + password);

            // Example: name "u" and password "p" give the bytes 00 75 00 70, sent as "AHUAcA==".
            String encodedString = Convert.ToBase64String(returnBytes, 0, returnBytes.Length);

            SendData(encodedString + Constants.CRLF, true);

            line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }
        }

        /// <summary>
        /// SASL LOGIN: three round trips, with AUTH, then the name, then the password, each reply
        /// checked for the failure marker.
        /// </summary>
        private void LoginLogin(String username, String password)
        {
            SendCommand(PopCommand.AUTH, "LOGIN");

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(4));
            }

            // The server then asks for the name and the password, each sent in base64.
            SendData(Convert.ToBase64String(Encoding.ASCII.GetBytes(username)) + Constants.CRLF);

            line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            // Only the password line is hidden from the log; the base64 name above is logged as
            // sent.
            SendData(Convert.ToBase64String(Encoding.ASCII.GetBytes(password)) + Constants.CRLF, true);

            line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }
        }

        /// <summary>
        /// SASL CRAM-MD5: decodes the server's base64 challenge, keys an HMAC-MD5 of it with the
        /// password, and answers with the name and the hex digest, base64-encoded.
        /// </summary>
        private void LoginCramMD5(String username, String password)
        {
            SendCommand(PopCommand.AUTH, "CRAM-MD5");

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            // A reply that is neither a failure nor a continuation starting with the resource
            // 18173 prefix is thrown whole.
            if (!line.StartsWith(ResourceStringLoader.LookupString(18173)))
            {
                throw new Pop3Exception(line);
            }

            ASCIIEncoding ascii = new ASCIIEncoding();

            // Removes a two-character prefix at the start and the trailing CRLF at the end,
            // leaving only the base64 challenge text.
            line = line.Substring(2);
            line = line.Substring(0, line.Length - 2);
            string challenge = line;

            byte[] challengeBytes = Convert.FromBase64String(challenge);

            line = ascii.GetString(challengeBytes, 0, challengeBytes.Length);
            
            byte[] digestOut = CramMD5(password, line);

            // The digest is written as 32 lowercase hex characters after one space, for example
            // "user 0a1b...".
            string returnStr = username + " " + ConvertByteArrayToString(digestOut);
            byte[] returnBytes = ascii.GetBytes(returnStr);

            string encodedString = Convert.ToBase64String(returnBytes, 0, returnBytes.Length);
            SendData(encodedString + Constants.CRLF);

            line = ReadLine();
            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(4));
            }
        }

        /// <summary>
        /// Both challenge and password go through ASCII, so characters outside ASCII are replaced
        /// before hashing.
        /// </summary>
        private byte[] CramMD5(string password, string challenge)
        {
            return HmacMd5(System.Text.Encoding.ASCII.GetBytes(challenge), System.Text.Encoding.ASCII.GetBytes(password));
        }
        /// <summary>
        /// Standard HMAC-MD5 over one 64-byte block: the key is padded to 64 bytes (or first hashed
        /// if longer), XORed with the inner pad, hashed with the message, then the outer pad is
        /// hashed with that inner digest.
        /// </summary>
        private byte[] HmacMd5(byte[] challengeBytes, byte[] pwBytes)
        {
            byte[] ipad = new byte[64];

            // Keys longer than the 64-byte MD5 block are replaced by their 16-byte MD5 digest, and
            // the rest of ipad stays zero as padding.
            if (pwBytes.GetLength(0) > ipad.GetLength(0))
            {
                Md5HasherBase md5 = new Md5Hasher();
                md5.DigestCompute(pwBytes).CopyTo(ipad, 0);
            }
            else
            {
                pwBytes.CopyTo(ipad, 0);
            }

            for (int i = 0; i < ipad.GetLength(0); i++)
            {
                ipad[i] ^= 0x36;
            }

            Md5HasherBase md = new Md5Hasher();

            md.TransformBlock(ipad, 0, ipad.GetLength(0), ipad, 0);
            md.TransformFinalBlock(challengeBytes, 0, challengeBytes.GetLength(0));

            byte[] innerHash = md.Hash;

            // ipad already holds key XOR 0x36, and XORing with 0x6a gives key XOR 0x5c, the outer
            // pad, without keeping the key a second time.
            for (int j = 0; j < ipad.GetLength(0); j++)
            {
                ipad[j] ^= 0x6a;
            }

            md = new Md5Hasher();

            md.TransformBlock(ipad, 0, ipad.GetLength(0), ipad, 0);
            md.TransformFinalBlock(innerHash, 0, innerHash.GetLength(0));

            byte[] digestOut = md.Hash;

            return digestOut;
        }
        
        /// <summary>
        /// Formats each byte as two lowercase hex digits, so a 16-byte MD5 digest becomes 32
        /// characters.
        /// </summary>
        private static String ConvertByteArrayToString(byte[] digestOut)
        {
            StringBuilder returnString = new StringBuilder(digestOut.Length * 2);

            for (int i = 0; i != digestOut.Length; i++)
            {

                returnString.Append(digestOut[i].ToString("x2"));
            }
            return returnString.ToString();
        }
        
        /// <summary>
        /// APOP login: sends the name and the lowercase hex MD5 of the greeting timestamp followed
        /// by the password, so the password itself never crosses the wire. Connect must have seen a
        /// timestamp first.
        /// </summary>
        public void Apop(String username, String password)
        {
            if (apop == null)
            {
                throw new Pop3Exception("No timestamp to authenticate.");
            }

            byte[] pwBytes;

            ASCIIEncoding ascii = new ASCIIEncoding();

            // The timestamp keeps its angle brackets, for example "<12.34@host>secret" is hashed.
            pwBytes = ascii.GetBytes(apop + password);

            byte[] digestOut;

            Md5HasherBase md = new Md5Hasher();
            digestOut = md.DigestCompute(pwBytes);

            String returnString = "";

            foreach (Byte b in digestOut)
            {
                returnString += string.Format("{0:x2}", b);
            }

            SendCommand(PopCommand.APOP, username + " " + returnString);

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }
        }

        /// <summary>
        /// Issues one LIST, then one RETR per listed index, so the messages come back in LIST order
        /// and all are held in memory at once.
        /// </summary>
        public Message[] GetMessages()
        {
            Message[] messages;
            MessageInfo[] messageInfo = List();
            
            messages = new Message[messageInfo.Length];

            for (int i = 0; i < messages.Length; i++)
            {
                messages[i] = GetMessage(messageInfo[i].Index);
            }
            return messages;
        }

        /// <summary>
        /// Sends RETR and reads raw bytes rather than lines, so the message keeps its bytes apart
        /// from the text decoding done for the end check.
        /// </summary>
        public byte[] GetMessageBytes(int messageIndex)
        {
            SendCommand(PopCommand.RETR, messageIndex.ToString());

            byte[] buffer = new byte[2048];
            byte[] bytes = null;
            string data = "";
            string lastData = "";

            using (MemoryStream memoryStream = new MemoryStream())
            {
                int amountRead;
                while (true)
                {
                    amountRead = stream.Read(buffer, 0, buffer.Length);

                    if (amountRead == 0)
                    {
                        throw new Pop3Exception("Connection is closed");
                    }

                    memoryStream.Write(buffer, 0, amountRead);

                    // This text is used only to detect the end or a failure; the bytes written
                    // above to memoryStream are what get returned.
                    data = System.Text.Encoding.Default.GetString(buffer, 0, amountRead);

                    // A very short chunk is joined to the previous one, so an end marker split
                    // across two reads is still found by EndsWith.
                    if (data.Length < 5)
                    {
                        data = lastData + data;
                    }

                    if (data.EndsWith(ResourceStringLoader.LookupString(18740)))
                    {
                        break;
                    }

                    // A failure is only recognized when it is at the start of the current chunk
                    // text, as it is for a RETR that is refused at once.
                    if (data.StartsWith(ResourceStringLoader.LookupString(18665)))
                    {
                        throw new Pop3Exception(data.Substring(5));
                    }

                    lastData = data;
                }

                // The status line before the message and the closing ".\r\n" after it are left out.
                byte[] reply = memoryStream.ToArray();
                // Example: a 100-byte reply whose first LF is at offset 9 gives start 10 and a
                // message of 100 - 10 - 3 = 87 bytes.
                int start = Array.IndexOf(reply, (byte)10) + 1;
                bytes = new byte[reply.Length - start - 3];
                Array.Copy(reply, start, bytes, 0, bytes.Length);
            }
            
            return bytes;
        }

        public Message GetMessage(int messageIndex)
        {
            byte[] bytes = GetMessageBytes(messageIndex);

            return new Message(bytes);
        }

        public void Noop()
        {
            SendCommand(PopCommand.NOOP);

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }
        }

        /// <summary>
        /// Upgrades a plain connection in place: the SslStream wraps the current stream, STLS is
        /// sent in clear, and the handshake runs only after a reply that is not a failure.
        /// </summary>
        public void StartTls()
        {
            string line;
            SslStream stream = null;

            if (validateRemoteCertificate)
            {
                stream = new SslStream(this.stream);
            }
            else
            {
                stream = new SslStream(this.stream, false, new RemoteCertificateValidationCallback(ValidateServerCertificate));
            }

            SendCommand(PopCommand.STLS);
            line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(4));
            }

            stream.AuthenticateAsClient(server);

            // From here on all commands and replies go through the encrypted stream; the old
            // stream stays underneath as its inner stream.
            this.stream = stream;
        }

        public void UndoDelete()
        {
            Reset();
        }

        /// <summary>
        /// RSET clears the deletion marks the server has set in this session; UndoDelete is the
        /// same call under another name.
        /// </summary>
        public void Reset()
        {
            SendCommand(PopCommand.RSET);

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(4));
            }
        }

        /// <summary>
        /// Marks every message currently listed for deletion, one DELE per index; POP3 servers
        /// remove marked messages only when the session ends with QUIT.
        /// </summary>
        public void Delete()
        {
            MessageInfo[] messageInfo = List();

            for(int i = 0; i < messageInfo.Length; i++)
            {
                int index = messageInfo[i].Index;
                Delete(index);
            }
        }

        public void Delete(int messageIndex)
        {
            SendCommand(PopCommand.DELE, messageIndex.ToString());

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }
        }

        /// <summary>
        /// Asks TOP for zero body lines and cuts the text at the first blank line, which in a mail
        /// message ends the header block.
        /// </summary>
        public String GetHeader(int messageIndex)
        {
            String returnString = GetHeader(messageIndex, 0);

            int end = returnString.IndexOf("\r\n\r\n");


            String retString = returnString.Substring(0, end);

            return retString;
        }

        public String GetHeader(int messageIndex, int numberOfLines)
        {
            if (numberOfLines < 0)
            {
                throw new ArgumentException("Invalid number of lines");
            }

            // TOP takes "index lines", for example message 3 with 5 lines sends "3 5".
            SendCommand(PopCommand.TOP, messageIndex.ToString() + " " + numberOfLines.ToString());

            string data = ReadLine();
            
            string line = data;

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            // Keeps reading lines until the reply ends with the resource 18740 end marker; the
            // marker stays on the returned text.
            while (!data.EndsWith(ResourceStringLoader.LookupString(18740)))
            {
                data = data + ReadLine();
            }

            if (data.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(data.Substring(5));
            }

            // Drops the status line: everything up to and including its CRLF is removed.
            int index = data.IndexOf(Constants.CRLF);

            return data.Substring(index + 2);
        }

        /// <summary>
        /// Parses a STAT reply such as "&lt;status&gt; 2 320" into a count of 2 and a total size of
        /// 320 bytes.
        /// </summary>
        public MailboxInfo GetMailboxInfo()
        {
            SendCommand(PopCommand.STAT);

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            line = line.Substring(4);

            string[] parts = line.Split(' ');

            int count = 0;

            long size = 0;

            // If either number is missing or unparsable, the exception is swallowed and the value
            // not yet parsed stays 0.
            try
            {
                count = int.Parse(parts[0]);
                size = Int64.Parse(parts[1]);
            }
            catch
            {
            }

            return new MailboxInfo(count, size); 
        }

        /// <summary>
        /// Sends UIDL with no argument and reads lines until the end marker, then turns each "index
        /// id" line into a MessageInfo.
        /// </summary>
        public MessageInfo[] GetUniqueID()
        {
            SendCommand(PopCommand.UIDL);

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            string data = line;

            while (!data.EndsWith(ResourceStringLoader.LookupString(18740)))
            {
                data = data + ReadLine();
            }

            ArrayList list = new ArrayList();

            // Splitting on both CR and LF leaves an empty piece after each line, for example
            // "S\r\n1 a\r\n2 b\r\n.\r\n" gives 9 pieces. The loop then covers indexes 2 to 4,
            // skipping the status line and the closing dot line.
            string[] lines = data.Split(new char[] { '\r', '\n' });

            for (int i = 2; i < lines.Length - 4; i++)
            {
                // Empty pieces between CR and LF are skipped here, and lines without exactly one
                // space are skipped next.
                if (lines[i].Length <= 1)
                {
                    continue;
                }

                string[] returnedData = lines[i].Split(' ');

                if (returnedData.Length != 2)
                {
                    continue;
                }

                list.Add(returnedData);
            }

            MessageInfo[] messageInfo = new MessageInfo[list.Count];

            for (int i = 0; i < list.Count; i++)
            {
                String[] value = (String[])list[i];
                int index = int.Parse(value[0]);
                messageInfo[i] = new MessageInfo(index, value[1]);
            }
            
            return messageInfo;
        }

        /// <summary>
        /// For a reply like "&lt;status&gt; 1 abc\r\n", cutting four characters from the front and
        /// the CRLF from the end leaves "1 abc", and the id "abc" is returned.
        /// </summary>
        public String GetUniqueID(int messageIndex)
        {
            SendCommand(PopCommand.UIDL, messageIndex.ToString());

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            line = line.Substring(4);

            line = line.Substring(0, line.Length - 2);

            string[] values = line.Split(' ');
            
            return values[1];
        }

        public MessageInfo[] List()
        {

            // Unlike GetUniqueID, the read loop also stops at a failure line, because a
            // single-line failure reply never ends with the end marker.
            SendCommand(PopCommand.LIST);

            string data = ReadLine();

            while (!data.StartsWith(ResourceStringLoader.LookupString(18665)) && !data.EndsWith(ResourceStringLoader.LookupString(18740)))
            {
                data = data + ReadLine();
            }

            if (data.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(data.Substring(5));
            }

            ArrayList list = new ArrayList();

            string[] lines = data.Split(new char[] { '\r', '\n' });

            // Uses the same index window as GetUniqueID: start at piece 2 and stop four pieces
            // before the end to skip the status and closing lines.
            for (int i = 2; i < lines.Length - 4; i++)
            {
                if (lines[i].Length <= 1)
                {
                    continue;
                }

                string[] returnedData = lines[i].Split(' ');

                if (returnedData.Length != 2)
                {
                    continue;
                }

                list.Add(returnedData);
            }

            MessageInfo[] messageInfo = new MessageInfo[list.Count];

            for (int i = 0; i < list.Count; i++)
            {
                String[] value = (String[])list[i];
                int index = int.Parse(value[0]);
                // A size that does not parse as long throws out of this method, and so out of
                // GetMessages and Delete too.
                long size = long.Parse(value[1]);
                messageInfo[i] = new MessageInfo(index, size);
            }
            return messageInfo;
        }

        public MessageInfo List(int messageIndex)
        {
            // A reply like "<status> 4 1200\r\n" becomes index 4 and size 1200 after the same
            // trimming as GetUniqueID(int).
            SendCommand(PopCommand.LIST, messageIndex.ToString());

            string line = ReadLine();

            if (line.StartsWith(ResourceStringLoader.LookupString(18665)))
            {
                throw new Pop3Exception(line.Substring(5));
            }

            line = line.Substring(4);

            line = line.Substring(0, line.Length - 2);

            string[] values = line.Split(' ');

            int index = int.Parse(values[0]);
            long size = long.Parse(values[1]);

            MessageInfo messageInfo = new MessageInfo(index, size);

            return messageInfo;
        }

        private void SendCommand(PopCommand command)
        {
            SendCommand(command, null);
        }

        /// <summary>
        /// A null or empty value sends the bare command; otherwise one space separates command and
        /// argument, and CRLF ends the line. For example DELE with "7" sends "DELE 7" and a CRLF,
        /// if that is the command's text.
        /// </summary>
        private void SendCommand(PopCommand command, String value)
        {
            String text = EnumDescriptions.ResultCodeText(command);

            if (value != null)
            {
                if (value.Length <= 0)
                {
                    text = text + Constants.CRLF;
                }
                else
                {
                    text = text + " " + value + Constants.CRLF;
                }
            }
            else
            {
                text = text + Constants.CRLF;
            }

            // PASS lines are logged as asterisks so the password never reaches the logger.
            SendData(text, command == PopCommand.PASS);
        }

        private void SendData(String text)
        {
            SendData(text, false);
        }

        /// <summary>
        /// Logging happens before the closed-stream check, so a command sent without a connection
        /// is still logged before the exception.
        /// </summary>
        private void SendData(String text, bool hideInLog)
        {
            if (hideInLog)
            {
                AppendLog("********" + Constants.CRLF);
            }
            else
            {
                AppendLog(text);
            }

            // Commands are encoded with the platform default encoding, while replies are decoded
            // as UTF-8 in ReadLine.
            byte[] data = System.Text.Encoding.Default.GetBytes(text);

            if (stream == null)
            {
                throw new Pop3Exception("Connection is closed");
            }

            stream.Write(data, 0, data.Length);
            stream.Flush();
        }

        private string ReadLine()
        {
            string returnString = "";

            byte[] buffer = new byte[2048];

            // Reads on until the reply ends with a line break, as a reply may come in pieces.
            while (true)
            {
                int amountRead = stream.Read(buffer, 0, buffer.Length);

                if (amountRead == 0)
                {
                    throw new Pop3Exception("Connection is closed");
                }

                // Each chunk is decoded on its own, and several reply lines that arrive in one
                // read are returned together as one string.
                returnString += System.Text.Encoding.UTF8.GetString(buffer, 0, amountRead);

                if (returnString.EndsWith(Constants.CRLF))
                {
                    break;
                }
            }

            // The reply is logged whole once complete, not chunk by chunk.
            AppendLog(returnString);
            
            return returnString;
        }

        /// <summary>
        /// Does nothing when no Logger is set, so logging stays optional everywhere.
        /// </summary>
        private void AppendLog(String value)
        {
            if (logger != null)
            {
                logger.Write(value);
            }
        }
    }
}
