Imports S22.Imap
Imports Independentsoft.Email
Imports Independentsoft.Email.Mime
Imports SelviRex.Modules.Logging

Public Class Email

    Private ReadOnly _logger As SelviRex.Modules.Logging.Logger
    Private ReadOnly _logConfig As LogConfig
    ''' <summary>
    ''' Text of the last error seen by New_EmailISoft. It is reset to empty at the start of each
    ''' call, and a later recipient's error overwrites an earlier one.
    ''' </summary>
    Public Err_Message As String
    ''' <summary>
    ''' Set by New_EmailISoft: reset to False at the start of each call and set to True once any
    ''' recipient's send succeeds. It is never reset within that call, so a later failure leaves it
    ''' True.
    ''' </summary>
    Public _msg_Send As Boolean

    ''' <summary>
    ''' The logger is taken from the given LogConfig once here, and every method logs through it.
    ''' </summary>
    Sub New(LogConfig As LogConfig)
        _logger = LogConfig.GetLogger()
        _logConfig = LogConfig
    End Sub

    ''' <summary>
    ''' Tests if login to email server is possible - General disconnects immediately after connect to avoid problems with server access settings.
    ''' 
    ''' </summary>
    ''' <param name="Server"></param>
    ''' <param name="Port"></param>
    ''' <param name="Username"></param>
    ''' <param name="Password"></param>
    ''' <param name="Folder">Folder to fetch from -> Important for case of Login in SharedMailboxes! Possible: "Posteingang" (or "inbox" or "INBOX" depending what the user has set earlier!)</param>
    ''' <returns></returns>
    Public Function TestIMAPLogin(Server As String, Port As Integer, Username As String, Password As String, Optional Folder As String = "Inbox") As Boolean
        _logger.Debug("Testing Login to Server {0}:{1} with user {2}", Server, Port, Username)
        Try
            _logger.Debug("Connecting...")
            ' The final True asks S22.Imap for an SSL connection with LOGIN authentication.
            ' Construction both connects and logs in, so a refused login can show up either as
            ' Authed = False or as an exception, and both lead to False.
            Using Client As New ImapClient(Server, Port, Username, Password, AuthMethod.Login, True)
                If Client.Authed = False Then
                    _logger.Warn("Connected to server but authentication failed.")
                    Return False
                End If
                _logger.Debug("Connection successful")
                _logger.Debug("Fetching MessageIds..")
                ' Only unread messages in the given folder are searched. On shared mailboxes the
                ' folder name must match the server's spelling, which is why it is a parameter.
                Dim uids = Client.Search(SearchCondition.Unseen, Folder)
                _logger.Debug("Found {0} messages", uids.Count)
                _logger.Debug("Fetching messages...")
                ' The messages are fetched only to prove that read access works, and the result is
                ' discarded. Passing False for the seen flag leaves them unread on the server.
                Client.GetMessages(uids, False, Folder)
                _logger.Debug("Messages fetched")
                Client.Dispose()
            End Using
            ' True is reached only after login, search and fetch all succeeded; any exception on
            ' the way is logged and turned into False.
            Return True
        Catch ex As Exception
            _logger.Error(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Connects to an IMAP server and retrieves all unread messages from a certain folder as list
    ''' </summary>
    ''' <param name="Server"></param>
    ''' <param name="Port"></param>
    ''' <param name="Username"></param>
    ''' <param name="Password"></param>
    ''' <param name="Folder">Folder to fetch from -> Important for case of usage of Shared Mailboxes when loggin in with a certain User instead the real mailbox Address -> possible Value: "Posteingang" (or "inbox" or "Inbox" ... or the user has set earlier!)</param>
    ''' <returns>List of Mime.Messages</returns>
    Public Function FetchIMAPMessages(Server As String, Port As Integer, Username As String, Password As String, Folder As String) As List(Of Message)
        ' Callers can tell cases apart: Nothing means the login failed or an exception occurred,
        ' while an empty list means the login worked but no unread messages were found.
        Dim messages As New List(Of Message)
        _logger.Debug("Connecting to Server {0}:{1} with user {2}", Server, Port, Username)
        Try
            _logger.Debug("Connecting...")
            Using Client As New ImapClient(Server, Port, Username, Password, AuthMethod.Login, True)
                If Client.Authed = False Then
                    _logger.Warn("Connected to server but authentication failed.")
                    Return Nothing
                End If
                _logger.Debug("Connection successful")
                _logger.Debug("Fetching MessageIds..")
                Dim uids = Client.Search(SearchCondition.Unseen, Folder)
                _logger.Debug("Found {0} messages", uids.Count)
                _logger.Debug("Fetching messages...")
                ' Each S22 MailMessage is converted to an Independentsoft Mime Message by
                ' serialising it to a temp .eml file and parsing that file back, so callers get
                ' the same Message type as the Independentsoft collectors return.
                For Each uid As UInteger In uids
                    Dim mail As System.Net.Mail.MailMessage = Client.GetMessage(uid, False, Folder)
                    ' GetTempFileName creates an empty file with a unique name, which
                    ' WriteMessageToFile then overwrites.
                    Dim filename As String = IO.Path.GetTempFileName
                    WriteMessageToFile(mail, filename)
                    Dim message As New Message(filename)
                    messages.Add(message)
                    ' The message has already been added to the list, so a failed delete only
                    ' leaves the temp file behind and is logged as a warning.
                    Try
                        IO.File.Delete(filename)
                    Catch ex As Exception
                        _logger.Error(ex)
                        _logger.Warn("Temp file could not be deleted")
                    End Try
                Next
                _logger.Debug("{0} Messages fetched", messages.Count)
            End Using
            Return messages
        Catch ex As Exception
            _logger.Error(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes a .NET Message as email file with Extension .eml
    ''' </summary>
    ''' <param name="Message"></param>
    ''' <param name="Filename"></param>
    ''' <returns></returns>
    Public Function WriteMessageToFile(ByVal Message As System.Net.Mail.MailMessage, ByVal Filename As String) As Boolean
        ' MailWriter is internal to System.Net.Mail, so it is looked up by name through
        ' reflection. The lookup gives Nothing on runtimes whose assembly lacks that type.
        Dim assembly As System.Reflection.Assembly = GetType(System.Net.Mail.SmtpClient).Assembly
        Dim _mailWriterType As Type = assembly.GetType("System.Net.Mail.MailWriter")
        'Create a stream where the message will be saved to
        Try
            If _mailWriterType Is Nothing Then
                ' Mono's System.Net.Mail has no MailWriter; its SmtpClient writes the .eml into a pickup folder instead.
                Dim pickup = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
                Using client As New System.Net.Mail.SmtpClient With {.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.SpecifiedPickupDirectory, .PickupDirectoryLocation = pickup}
                    client.Send(Message)
                End Using
                ' The True argument lets the copy overwrite the target, which matters because
                ' callers pass a temp file that already exists.
                IO.File.Copy(IO.Directory.GetFiles(pickup)(0), Filename, True)
                IO.Directory.Delete(pickup, True)
                Return True
            End If
            'Create an instance of the internal class MailWriter so we can save the message
            Using _fileStream = New System.IO.FileStream(Filename, System.IO.FileMode.Create)
                ' This gets the non-public instance constructor of MailWriter that takes a single
                ' Stream, so the writer serialises straight into the file stream.
                Dim _mailWriterContructor = _mailWriterType.GetConstructor(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New System.Type() {GetType(System.IO.Stream)}, Nothing)
                Dim _mailWriter = _mailWriterContructor.Invoke(New Object() {_fileStream})
                'Call the Send method with our MailWriter object
                Dim method As Reflection.MethodInfo = GetType(System.Net.Mail.MailMessage).GetMethod("Send", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
                ' The non-public Send method of MailMessage is called with the writer and two
                ' flags, so the message is written in wire format into the stream instead of going
                ' to a server.
                method.Invoke(Message, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {_mailWriter, True, True}, Nothing)
            End Using
            Return True
        Catch ex As Exception
            ' Failures are not logged here; the caller only sees False.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Has no declared return type, so it returns Object: an ArrayList of Independentsoft Message
    ''' objects on success, or Nothing after any exception. Unlike FetchIMAPMessages, it does not
    ''' filter for unread messages, only by subject.
    ''' </summary>
    Public Function IMAP_COLLECT(ByVal INBOXNAME As String, ByVal MYMAIL_SERVER As String, ByVal MYMAIL_PORT As Integer, ByVal MYMAIL_USER As String, ByVal MYMAIL_USER_PW As String)
        Try
            Dim MyCol As New ArrayList
            _logger.Info(String.Format("Working on IMAP_COLLECT..."))
            ' Create a new client.
            Dim client As New Independentsoft.Email.Imap.ImapClient(MYMAIL_SERVER, MYMAIL_PORT)
            client.Connect()
            client.Login(MYMAIL_USER, MYMAIL_USER_PW)
            ' The folder must be selected before ListMessages, which returns the envelopes of the
            ' selected folder.
            client.SelectFolder(INBOXNAME)
            Dim envelopes() As Independentsoft.Email.Imap.Envelope = client.ListMessages()

            For i As Integer = 0 To envelopes.Length - 1
                ' Envelopes whose Subject is Nothing are skipped completely: they are neither
                ' logged nor collected.
                If Not IsNothing(envelopes(i).Subject) Then
                    _logger.Info(String.Format("Working on email: UniqueID: {0} - Subject:{1} - Date {2}", envelopes(i).UniqueID, envelopes(i).Subject, envelopes(i).Date.ToString))
                    ' The full message is fetched by the envelope's UniqueID, and a Nothing result
                    ' is dropped instead of being added.
                    Dim MyMsg As Message = client.GetMessage(envelopes(i).UniqueID)
                    If Not IsNothing(MyMsg) Then
                        MyCol.Add(MyMsg)
                    End If
                End If
            Next
            client.Disconnect()
            _logger.Debug("IMAP_COLLECT finished!")
            Return MyCol

        Catch ex As Exception
            _logger.Error(ex, "Unexpected Error in IMAP COLLECT:")
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Same connection steps as IMAP_COLLECT, but it shows a MsgBox for each message, so it only
    ''' works in an interactive session and blocks until each box is closed. It returns True or
    ''' False instead of the messages.
    ''' </summary>
    Public Function TEST_IMAP_COLLECT(ByVal INBOXNAME As String, ByVal MYMAIL_SERVER As String, ByVal MYMAIL_PORT As Integer, ByVal MYMAIL_USER As String, ByVal MYMAIL_USER_PW As String)
        Try
            _logger.Info(String.Format("Working on TEST_IMAP_COLLECT....."))
            ' Create a new client.
            Dim myclient As New Independentsoft.Email.Imap.ImapClient(MYMAIL_SERVER, MYMAIL_PORT)
            myclient.Connect()
            myclient.Login(MYMAIL_USER, MYMAIL_USER_PW)
            myclient.SelectFolder(INBOXNAME)
            Dim envelopes() As Independentsoft.Email.Imap.Envelope = myclient.ListMessages()

            For i As Integer = 0 To envelopes.Length - 1
                If Not IsNothing(envelopes(i).Subject) Then
                    MsgBox(String.Format("Working on email: UniqueID: {0} - Subject:{1} - Date {2}", envelopes(i).UniqueID, envelopes(i).Subject, envelopes(i).Date.ToString))
                    ' The fetched message is discarded; the call only checks that retrieval works
                    ' for each envelope.
                    myclient.GetMessage(envelopes(i).UniqueID)
                End If
            Next
            myclient.Disconnect()
            _logger.Info("TEST_IMAP_COLLECT finished!")
            Return True

        Catch ex As Exception
            _logger.Error(ex, "Unexpected Error in TEST_IMAP_COLLECT:")
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Returns Object, either an ArrayList of every message on the POP3 server or Nothing after any
    ''' exception. Unlike IMAP_COLLECT, there is no subject filter and no folder.
    ''' </summary>
    Public Function POP3_COLLECT(ByVal MYMAIL_SERVER As String, ByVal MYMAIL_PORT As Integer, ByVal MYMAIL_USER As String, ByVal MYMAIL_USER_PW As String)
        Try
            Dim MyCol As New ArrayList
            _logger.Debug(String.Format("Working on POP3_COLLECT....."))
            Dim myclient As New Independentsoft.Email.Pop3.Pop3Client(MYMAIL_SERVER, MYMAIL_PORT)
            ' Certificate validation is switched on before Connect so that it applies to this
            ' connection.
            myclient.ValidateRemoteCertificate = True
            myclient.Connect()
            _logger.Debug(String.Format("..connected!"))
            myclient.Login(MYMAIL_USER, MYMAIL_USER_PW)
            Dim envelopes() As Independentsoft.Email.Pop3.MessageInfo = myclient.List()
            For i As Integer = 0 To envelopes.Length - 1
                ' Messages are fetched by the Index that List reported, in the order the server
                ' listed them.
                Dim MyMsg As Message = myclient.GetMessage(envelopes(i).Index)
                MyCol.Add(MyMsg)
                ' The logging is wrapped on its own, so a failure while formatting the subject
                ' cannot stop the message from being collected.
                Try
                    _logger.Debug(String.Format("Message [{0}] added", MyMsg.Subject))
                Catch ex As Exception

                End Try

            Next
            myclient.Disconnect()
            _logger.Debug(String.Format(" POP3_COLLECT finished!"))
            Return MyCol

        Catch ex As Exception
            _logger.Error(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Interactive version of POP3_COLLECT: one MsgBox per message and one at the end. It returns
    ''' False only if an exception occurs.
    ''' </summary>
    Public Function TEST_POP3_COLLECT(ByVal MYMAIL_SERVER As String, ByVal MYMAIL_PORT As Integer, ByVal MYMAIL_USER As String, ByVal MYMAIL_USER_PW As String) As Boolean
        Try
            _logger.Debug(String.Format("Working on TEST_POP3_COLLECT..."))
            Dim myclient As New Independentsoft.Email.Pop3.Pop3Client(MYMAIL_SERVER, MYMAIL_PORT)
            myclient.ValidateRemoteCertificate = True
            myclient.Connect()
            _logger.Debug(String.Format("..connected!"))
            myclient.Login(MYMAIL_USER, MYMAIL_USER_PW)

            Dim envelopes() As Independentsoft.Email.Pop3.MessageInfo = myclient.List()

            For i As Integer = 0 To envelopes.Length - 1
                Dim MyMsg As Message = myclient.GetMessage(envelopes(i).Index)
                MsgBox(String.Format("Message [{0}] added", MyMsg.Subject))

            Next
            myclient.Disconnect()
            MsgBox(String.Format("TEST_POP3_COLLECT finished!"))
            Return True

        Catch ex As Exception
            _logger.Error(ex)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' If (sent Internally or only for Tests - Internal Exchange Server -Traditional Authentification with System.Net.SMTP)
    ''' </summary>
    ''' <param name="mailto"></param>
    ''' <param name="mailSubject"></param>
    ''' <param name="mailBody"></param>
    ''' <param name="mailfrom"></param>
    ''' <param name="mailsmtp"></param>
    ''' <param name="mailport"></param>
    ''' <param name="mailUser"></param>
    ''' <param name="mailPW"></param>
    ''' <param name="AUTH_TYPE"></param>
    ''' <param name="SENDER_INSTANCE"></param>
    ''' <param name="attachmentString"></param>
    ''' <param name="Test"> Sends Body-Text = Properties to test </param>
    ''' <returns>True when Email could be prepared</returns>
    Public Function NewEmail(ByVal mailto As String,
                             ByVal mailSubject As String,
                             ByVal mailBody As String,
                             ByVal mailfrom As String,
                             ByVal mailsmtp As String,
                             ByVal mailport As Integer,
                             ByVal mailUser As String,
                             ByVal mailPW As String,
                             ByVal AUTH_TYPE As String,
                             ByVal SENDER_INSTANCE As String,
                             Optional attachmentString As String = "",
                             Optional Test As Boolean = False)


        ' Declared outside the Try so that the Catch block can still log the client and message
        ' settings.
        Dim mailrecipients() As String
        Dim myMessage As New System.Net.Mail.MailMessage
        Dim myClient As New Net.Mail.SmtpClient
        Dim Err_Occurred As Boolean = False
        Dim oMailRecipient As String

        Try

            'For each email split with ";"
            If mailto.Contains(";") Then
                mailrecipients = mailto.Split(";")
            Else
                ' ReDim Preserve on an array that is still Nothing simply creates a one-element
                ' array for the single recipient.
                ReDim Preserve mailrecipients(0)
                mailrecipients(0) = mailto
            End If


            For Each oMailRecipient In mailrecipients

                ' A new message is built for each recipient, so each mail carries exactly one To
                ' address.
                myMessage = New System.Net.Mail.MailMessage

                _logger.Debug(String.Format("oMailReceipiant [{0}]", oMailRecipient))
                _logger.Debug(String.Format("mailsmtp [{0}]", mailsmtp))

                Try
                    ' If the client cannot be created, the method returns False at once;
                    ' recipients earlier in the list have already been sent to.
                    myClient = New Net.Mail.SmtpClient(mailsmtp, mailport)
                Catch ex As Exception
                    _logger.Warn(String.Format("Could not create SMTP-Client: [{0}]", ex.Message))
                    Return False
                End Try

                myClient.DeliveryMethod = System.Net.Mail.SmtpDeliveryMethod.Network
                myClient.Port = mailport

                _logger.Debug(String.Format("mailport [{0}]", mailport))

                ' The comparison is exact and case-sensitive: only "SSL" turns encryption on, and
                ' any other value, including "ssl" or "TLS", sends without it.
                If AUTH_TYPE = "SSL" Then
                    _logger.Debug("SSL = true")
                    myClient.EnableSsl = True
                Else
                    _logger.Debug("SSL = false")
                    myClient.EnableSsl = False
                End If

                _logger.Debug(String.Format("mailUser [{0}]", mailUser))
                myClient.Credentials = New System.Net.NetworkCredential(mailUser, mailPW)
                myClient.UseDefaultCredentials = False
                ' In test mode the body lists the SMTP settings with the password masked, so a
                ' test mail shows which profile values were used.
                If Test Then
                    myMessage.Body = String.Format("This is the body (text will be replaced within profile)! <br> mailsmtp: {0} <br> mailport: {1} <br> mailUser: {2} <br> mailPW: XXXX <br> AUTH_TYPE: {3}", mailsmtp, mailport, mailUser, AUTH_TYPE)
                Else
                    myMessage.Body = mailBody
                End If

                _logger.Debug(String.Format("mailBody [{0}]", mailBody))

                ' The same text is added again as an alternate view marked text/html, so clients
                ' that prefer HTML render the body as HTML.
                Dim htmlView As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(myMessage.Body)
                htmlView.ContentType = New System.Net.Mime.ContentType("text/html")
                myMessage.AlternateViews.Add(htmlView)

                _logger.Debug(String.Format("attachmentString [{0}]", attachmentString))
                ' A single file path is attached. A path that does not exist makes the Attachment
                ' constructor throw, which ends the whole call with False.
                If attachmentString <> "" Then
                    _logger.Info(String.Format("Attachment Path is: {0}", attachmentString))
                    Dim a As New System.Net.Mail.Attachment(attachmentString)
                    myMessage.Attachments.Add(a)
                Else
                    _logger.Debug("No Attachment.")
                End If

                _logger.Debug(String.Format("mailfrom [{0}]", mailfrom))
                myMessage.From = New System.Net.Mail.MailAddress(mailfrom)

                _logger.Debug(String.Format("mailSubject [{0}]", mailSubject))
                myMessage.Subject = mailSubject
                myMessage.To.Add(New System.Net.Mail.MailAddress(oMailRecipient))

                _logger.Debug("Now Sending mail...")

                ' Send blocks until the server accepts the mail or throws; the message is disposed
                ' only after a successful send.
                myClient.Send(myMessage)
                myMessage.Dispose()

                _logger.Debug("Mail has been sent!")
                _logger.Info("Message to " & oMailRecipient & " has been send.")

            Next


            ' In practice True means that every recipient was sent to, because any failure inside
            ' the loop jumps to the Catch and returns False.
            If Err_Occurred Then
                Return False
            Else
                Return True
            End If


        Catch ex As Exception
            ' Any exception stops the loop, so recipients after the failing one get no mail.
            _logger.Error(ex)

            ' The diagnostics are guarded on their own because properties such as From or Body may
            ' still be unset when the error happened, and a failure while logging must not hide
            ' the False result.
            Try
                _logger.Info("Unexpected error in Sending smtp-Mail: ")
                If Not IsNothing(myClient) Then
                    _logger.Info(String.Format("myClient.Host: {0}", myClient.Host.ToString))
                    _logger.Info(String.Format("myClient.Port: {0}", myClient.Port.ToString))
                    _logger.Info(String.Format("myClient.EnableSsl: {0}", myClient.EnableSsl.ToString))
                End If
                If Not IsNothing(myMessage) Then
                    _logger.Info(String.Format("myMesssage.Subject: {0}", myMessage.Subject.ToString))
                    _logger.Info(String.Format("myMesssage.Body: {0}", myMessage.Body.ToString))
                    _logger.Info(String.Format("myMesssage.From: {0}", myMessage.From.ToString))
                End If

            Catch ex2 As Exception

            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Email-send function with Independentsoft - 
    ''' *External Communication - 
    ''' *working also with newer authentications....
    ''' </summary>
    ''' <param name="mailto"></param>
    ''' <param name="mailSubject"></param>
    ''' <param name="mailBody"></param>
    ''' <param name="mailsmtp"></param>
    ''' <param name="mailport"></param>
    ''' <param name="mailUser"></param>
    ''' <param name="mailPW"></param>
    ''' <param name="AUTH_TYPE"></param>
    ''' <param name="SENDER_INSTANCE"></param>
    ''' <param name="attment"></param>
    ''' <returns></returns>
    Public Function New_EmailISoft(ByVal mailSubject As String, ByVal mailBody As String, ByVal mailto As String, ByVal from_mailaddress As String, ByVal from_name As String, ByVal mailsmtp As String, mailport As Integer, mailUser As String, mailPW As String, AUTH_TYPE As String, ByVal SENDER_INSTANCE As String, Optional attment As String = "")
        ' Err_Occured is shared across recipients, so one failed recipient makes the whole call
        ' return False even if the others succeeded.
        Dim Err_Occured As Boolean
        Dim mailrecipients() As String

        Try


            ' Both status fields are cleared so that they describe only this call.
            Me.Err_Message = ""
            Me._msg_Send = False

            ' This sets the protocol for the whole process, so it also affects every other
            ' ServicePointManager connection made after this call.
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            _logger.Debug("in Email_Send_Independentsoft..")
            If mailto.Contains(";") Then
                mailrecipients = mailto.Split(";")
            Else
                ReDim Preserve mailrecipients(0)
                mailrecipients(0) = mailto
            End If
            Err_Occured = False

            For Each oMailTo As String In mailrecipients

                _logger.Debug(String.Format("Working on email for {0}..", oMailTo))
                Try


                    ' A new Mime message and client are built for each recipient, and the sender's
                    ' display name comes from from_name.
                    Dim myMessage As New Mime.Message
                    myMessage.From = New Mime.Mailbox(from_mailaddress, from_name)
                    myMessage.To.Add(New Mime.Mailbox(oMailTo))
                    myMessage.Subject = mailSubject
                    _logger.Debug("Message created..")


                    Dim MultiBodyPart As New Independentsoft.Email.Mime.BodyPart
                    ' The body is sent as one HTML part in UTF-8 with Base64 transfer encoding, so
                    ' non-ASCII text survives any mail relay.
                    MultiBodyPart.ContentType = New Independentsoft.Email.Mime.ContentType("text", "html", "utf-8")
                    MultiBodyPart.ContentTransferEncoding = Independentsoft.Email.Mime.ContentTransferEncoding.Base64
                    MultiBodyPart.Body = mailBody
                    myMessage.BodyParts.Add(MultiBodyPart)

                    Dim myClient As Smtp.SmtpClient

                    ' A missing attachment file only logs a warning, and the mail is still sent
                    ' without it.
                    If attment <> String.Empty Then
                        If IO.File.Exists(attment) Then
                            Dim Attachment As New Mime.Attachment(attment)
                            ' The check is case-insensitive through ToLower, so "Report.PDF" gets
                            ' application/pdf. Extensions other than pdf, jpg and docx keep the
                            ' content type that the Attachment constructor set.
                            If attment.ToLower.EndsWith("pdf") Then
                                Attachment.ContentType = New Mime.ContentType("application", "pdf")
                            ElseIf attment.ToLower.EndsWith("jpg") Then
                                Attachment.ContentType = New Mime.ContentType("image", "jpeg")
                            ElseIf attment.ToLower.EndsWith("docx") Then
                                Attachment.ContentType = New Mime.ContentType("application", "vnd.openxmlformats-officedocument.wordprocessingml.document")
                            End If
                            myMessage.BodyParts.Add(Attachment)
                        Else
                            _logger.Warn(String.Format("Attachment {0} is not existing!", attment))
                        End If
                    End If
                    Try
                        ' If the client cannot be created, only this recipient is flagged and
                        ' skipped; the loop goes on with the next one.
                        myClient = New Smtp.SmtpClient(mailsmtp, mailport)
                    Catch ex As Exception
                        _logger.Warn("clsEmail.Create Client: " & ex.Message)
                        Err_Occured = True
                        Continue For
                    End Try

                    Try
                        ' A failure on this first connect is only logged; the later connect or
                        ' login decides whether the recipient fails.
                        myClient.Connect()
                    Catch ex As Exception
                        _logger.Warn("clsEmail.Client.Connect1: " & ex.Message)
                        _logger.Debug("Error in ClientConnect - but still trying to send")
                    End Try

                    _logger.Debug("Connected to Client!")


                    ' "TLS" upgrades the open connection with STARTTLS, "SSL" enables SSL for the
                    ' reconnect below, and any other value stays unencrypted. The comparison is
                    ' case-sensitive.
                    If AUTH_TYPE = "SSL" Then
                        myClient.EnableSsl = True
                        _logger.Debug("Authentification via SSL.")
                    ElseIf AUTH_TYPE = "TLS" Then
                        myClient.StartTls()
                        myClient.EnableSsl = False
                        _logger.Debug("Authentification via TLS. SSL disabled")
                    Else
                        myClient.EnableSsl = False
                        _logger.Debug("Authentification NONE. SSL disabled")
                    End If

                    Try
                        ' The STARTTLS session above is kept; the other types connect again, now with their SSL setting.
                        If AUTH_TYPE <> "TLS" Then myClient.Connect()
                    Catch ex As Exception
                        _logger.Warn("clsEmail.Client.Connect: " & ex.Message)
                        ' A failed reconnect flags the call and records the message, but login and
                        ' send are still attempted for this recipient.
                        Me.Err_Message = "clsEmail.Client.Connect: " & ex.Message
                        Err_Occured = True
                    End Try

                    Try
                        ' A server name containing "office365.com" gets explicit LOGIN
                        ' authentication first; other hosts use the client's default Login
                        ' overload.
                        If mailsmtp.Contains("office365.com") Then
                            myClient.Login(mailUser, mailPW, Independentsoft.Email.AuthenticationType.Login)
                        Else
                            myClient.Login(mailUser, mailPW)
                        End If

                        _logger.Debug("Logged in!")
                    Catch ex As Exception

                        ' Fallback chain: for office365 hosts the next try is None; for other
                        ' hosts it is Auto and then None. If all attempts fail, the recipient is
                        ' skipped.
                        Try
                            If mailsmtp.Contains("office365.com") Then
                                myClient.Login(mailUser, mailPW, Independentsoft.Email.AuthenticationType.None)
                            Else
                                myClient.Login(mailUser, mailPW, Independentsoft.Email.AuthenticationType.Auto)
                            End If
                        Catch ex2 As Exception
                            Try
                                myClient.Login(mailUser, mailPW, Independentsoft.Email.AuthenticationType.None)
                            Catch ex3 As Exception
                                ' The first login exception (ex) is logged, not the last one, and
                                ' the client is disconnected before moving on to the next
                                ' recipient.
                                _logger.Warn("clsEmail.Client.Login: " & ex.Message)
                                Err_Occured = True
                                myClient.Disconnect()
                                Continue For
                            End Try
                        End Try
                    End Try

                    Try
                        myClient.Send(myMessage)
                        _logger.Info("Message to " & oMailTo & " has been send.")
                        ' Once any recipient has been sent to, _msg_Send stays True for the rest
                        ' of the call.
                        Me._msg_Send = True
                    Catch ex As Exception
                        _logger.Warn("clsEmail.Client.Send: " & ex.Message)
                        Me.Err_Message = ex.Message
                        Err_Occured = True
                        myClient.Disconnect()
                        Continue For

                    End Try
                    myClient.Disconnect()

                Catch ex As Exception
                    ' If a mail was already sent, an unexpected error here is logged as an
                    ' Info-level closing error instead of a full error, but it still flags the
                    ' call.
                    Me.Err_Message = ex.Message
                    If Me._msg_Send Then
                        _logger.Info(String.Format("Error Closing Connection [{0}]", ex.Message))
                    Else
                        _logger.Error(ex)
                    End If

                    Err_Occured = True
                End Try

            Next

            ' Example: with three recipients where only the second fails to log in, two mails go
            ' out, _msg_Send is True, and the result is still False.
            If Err_Occured Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            _logger.Error(ex)
            Me.Err_Message = ex.Message
            Return False
        End Try


    End Function

    ''' <summary>
    ''' Returns Object. Any POLLTYPE other than "POP" or "IMAP" reaches the end without a Return, so
    ''' the caller gets Nothing; exceptions give False.
    ''' </summary>
    Public Function DELETE_EMAIL(ByVal POLLTYPE As String, ByVal msgid As String, ByVal MYMAIL_SERVER As String, ByVal MYMAIL_PORT As Integer, ByVal MYMAIL_USER As String, ByVal MYMAIL_USER_PW As String)

        Try


            If POLLTYPE = "POP" Then


                Dim myclient As New Independentsoft.Email.Pop3.Pop3Client(MYMAIL_SERVER, MYMAIL_PORT)
                myclient.ValidateRemoteCertificate = True
                myclient.Connect()
                myclient.Login(MYMAIL_USER, MYMAIL_USER_PW)

                Dim envelopes() As Independentsoft.Email.Pop3.MessageInfo = myclient.List()

                ' POP3 offers no search by Message-ID here, so each message is downloaded in turn
                ' until its MessageID equals msgid.
                For i As Integer = 0 To envelopes.Length - 1
                    Dim MyMsg As Message = myclient.GetMessage(envelopes(i).Index)
                    If MyMsg.MessageID = msgid Then
                        myclient.Delete(envelopes(i).Index)
                        _logger.Info(String.Format("Message [{0}] was deleted!", MyMsg.Subject))
                        ' Only the first match is deleted, and the rest of the mailbox is not
                        ' read.
                        Exit For
                    End If

                Next
                myclient.Disconnect()
                ' True is returned whether or not a matching message was found.
                Return True

            ElseIf POLLTYPE = "IMAP" Then

                Dim myclient As New Independentsoft.Email.Imap.ImapClient(MYMAIL_SERVER, MYMAIL_PORT)
                myclient.ValidateRemoteCertificate = True
                myclient.Connect()
                myclient.Login(MYMAIL_USER, MYMAIL_USER_PW)
                ' The folder is always "Inbox", whatever folder the messages were collected from.
                myclient.SelectFolder("Inbox")
                Dim envelopes() As Independentsoft.Email.Imap.Envelope = myclient.ListMessages()

                For i As Integer = 0 To envelopes.Length - 1
                    ' Unlike the POP branch, every envelope with the matching MessageID is
                    ' deleted, not just the first.
                    If envelopes(i).MessageID = msgid Then
                        myclient.Delete(envelopes(i).UniqueID)
                    End If

                Next
                ' Expunge runs after the loop so that all messages marked for deletion are removed
                ' in one step.
                myclient.Expunge()
                myclient.Disconnect()
                Return True

            End If

        Catch ex As Exception
            _logger.Error(ex)
            Return False

        End Try

    End Function

End Class
