Imports SelviRex.Modules.Logging
Imports Limilabs.Client.IMAP
Imports Limilabs.Mail
Imports IMAP = Limilabs.Client.IMAP.Imap
Imports SMTP = Limilabs.Client.SMTP.Smtp

''' <summary>
''' Test mails and IMAP checks of an e-mail account for the config program, on the same clients as
''' Email2. AUTH_TYPE "SSL" connects encrypted from the start, "TLS" or "STARTTLS" upgrades a plain
''' connection, anything else stays plain.
''' </summary>
Public Class Limilab

    Private ReadOnly Logger As Logger
    Private ReadOnly LoggerMail As Logger
    Private ImapClient As IMAP
    Private ImapFolder As String
    Private LogProtocol As Boolean = False

    Public Sub New(pLogConfig As LogConfig)
        Logger = pLogConfig.GetLogger()
        LoggerMail = pLogConfig.GetLogger("Limilabs.Mail")
        Limilabs.Mail.Log.Enabled = True
        AddHandler Limilabs.Mail.Log.WriteLine, AddressOf Me.ProcessMailLog
    End Sub

    Private Sub ProcessMailLog(pMessage As String)
        If LogProtocol Then
            LoggerMail.Debug(pMessage)
        End If
    End Sub

    Private Sub Connect(pClient As Object, pServer As String, pPort As Integer, pAuthType As String)
        Select Case pAuthType.ToUpper()
            Case "SSL"
                pClient.ConnectSSL(pServer, pPort)
            Case "TLS", "STARTTLS"
                pClient.Connect(pServer, pPort)
                pClient.StartTLS()
            Case Else
                pClient.Connect(pServer, pPort)
        End Select
    End Sub

    ''' <summary>
    ''' Sends one mail to each recipient of mailto (split on ";") over one SMTP connection.
    ''' With Test = True the body lists the connection's properties instead of mailBody.
    ''' </summary>
    ''' <returns>True when every mail was sent</returns>
    Public Function NewSMTPEmail(mailto As String, mailSubject As String, mailBody As String, mailfrom As String,
                                 mailsmtp As String, mailport As Integer, mailUser As String, mailPW As String,
                                 AUTH_TYPE As String, SENDER_INSTANCE As String, attachmentString As String,
                                 mailfromName As String, Test As Boolean) As Boolean
        Dim Client As New SMTP
        Try
            Logger.Info("Sending mail [{0}] from [{1}] through [{2}:{3}] ({4})", mailSubject, SENDER_INSTANCE, mailsmtp, mailport, AUTH_TYPE)
            Connect(Client, mailsmtp, mailport, AUTH_TYPE)
            Client.UseBestLogin(mailUser, mailPW)

            If Test Then
                mailBody = String.Format("This is the body (text will be replaced within profile)! <br> mailsmtp: {0} <br> mailport: {1} <br> mailUser: {2} <br> mailPW: XXXX <br> AUTH_TYPE: {3}", mailsmtp, mailport, mailUser, AUTH_TYPE)
            End If

            For Each Receiver As String In mailto.Split(";")
                Dim mb As New MailBuilder()
                mb.From.Add(New Headers.MailBox(mailfrom, mailfromName))
                mb.To.Add(New Headers.MailBox(Receiver))
                mb.Subject = mailSubject
                mb.Html = mailBody
                If attachmentString <> "" Then mb.AddAttachment(attachmentString)
                Client.SendMessage(mb.Create())
                Logger.Info("Message to {0} has been sent.", Receiver)
            Next
            Return True
        Catch ex As Exception
            Logger.Warn("Sending mail through [{0}] failed!", mailsmtp)
            Logger.Error(ex)
            Return False
        Finally
            Client.Close()
        End Try
    End Function

    ''' <summary>
    ''' Connects and logs in to the IMAP server for the folder that the later calls use.
    ''' </summary>
    ''' <param name="pLogProtocol">Writes the server dialogue to the "Limilabs.Mail" log (debug).</param>
    Public Function InitIMAP(pLogProtocol As Boolean, pServer As String, pPort As Integer, pUser As String, pPassword As String, pAuthType As String, pFolder As String) As Boolean
        LogProtocol = pLogProtocol
        ImapFolder = pFolder
        CloseImap()
        ImapClient = New IMAP
        Try
            Logger.Info("Connecting to IMAP server [{0}:{1}] with user [{2}]", pServer, pPort, pUser)
            Connect(ImapClient, pServer, pPort, pAuthType)
            ImapClient.UseBestLogin(pUser, pPassword)
            Return True
        Catch ex As Exception
            Logger.Warn("Could not connect to server [{0}] with user [{1}]", pServer, pUser)
            Logger.Error(ex)
            Return False
        End Try
    End Function

    ''' <summary>True when the folder given to InitIMAP can be selected.</summary>
    Public Function IMAPTestLogin() As Boolean
        Try
            ImapClient.Select(ImapFolder)
            Return True
        Catch ex As Exception
            Logger.Warn("Login failed for IMAP server!")
            Logger.Error(ex)
            Return False
        End Try
    End Function

    ''' <summary>The UIDs of the unseen mails of the folder, or Nothing when that fails.</summary>
    Public Function IMAPGetUnseenMessageIDs() As List(Of Long)
        Try
            ImapClient.Select(ImapFolder)
            Return ImapClient.Search(Flag.Unseen)
        Catch ex As Exception
            Logger.Warn("Fetching unseen messages of folder [{0}] failed!", ImapFolder)
            Logger.Error(ex)
            Return Nothing
        End Try
    End Function

    Public Sub CloseImap()
        Try
            ImapClient?.Close()
        Catch ex As Exception
            Logger.Error(ex)
        End Try
    End Sub

End Class
