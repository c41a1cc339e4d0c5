' Wraps the Limilabs mail library for IMAP and SMTP connections, reading unseen or specific IMAP
' messages, sending plain text mail, and handling .eml and .msg files on disk. Connections are
' opened and logged in by the New_ methods and can then be checked with the Test_ methods or used
' by the fetch and send methods. Every file operation first goes through MaybeConvert_MsgToEml, so
' .msg input is turned into a temporary .eml copy before parsing. Converted copies and saved
' attachments are recorded in TempFiles until Clear_TempFiles deletes them. Library log output is
' routed to a separate logger and muted while message bodies are transferred.
Imports System.IO
Imports System.Net.Mail
Imports SelviRex.Modules.Filesystem
Imports SelviRex.Modules.Language.Utils
Imports SelviRex.Modules.Logging
Imports Limilabs.Client.IMAP
Imports Limilabs.Client.SMTP
Imports Limilabs.Mail
Imports Limilabs.Mail.MIME
Imports Limilabs.Mail.MSG
Imports IMAP = Limilabs.Client.IMAP.Imap
Imports SMTP = Limilabs.Client.SMTP.Smtp



''' <summary>
''' Each instance keeps its own loggers, a MailBuilder used for parsing EML content, and a list of
''' temporary files it created.
''' </summary>
Public Class Email2

    Private ReadOnly Logger As Logger
    Private ReadOnly LoggerMail As Logger
    Private ReadOnly LogConfig As LogConfig
    Private ReadOnly FileEx As Filesystem.File
    Private ReadOnly MailBuilder As New MailBuilder
    ''' <summary>
    ''' Holds every temp file path this instance created: converted .eml copies and saved
    ''' attachments. Clear_TempFiles deletes these paths but does not empty the list.
    ''' </summary>
    Private ReadOnly TempFiles As New List(Of String)

    ''' <summary>
    ''' Shared between the fetch methods and ProcessMailLog: set to True around bulk transfers so
    ''' the library's debug output for whole message bodies is not written to the mail log.
    ''' </summary>
    Private DisableExcessiveLogging As Boolean = False

    Public Sub New(pLogConfig As LogConfig)

        LogConfig = pLogConfig
        Logger = pLogConfig.GetLogger()
        LoggerMail = pLogConfig.GetLogger("Limilabs.Mail")

        FileEx = New Filesystem.File(pLogConfig)

        'Enable LimiLabs Mailserver Logging Debug
        Limilabs.Mail.Log.Enabled = True
        ' Log is reached through the library's type name, so enabling it is process-wide; each new
        ' instance attaches its own handler and receives every library log line.
        AddHandler Limilabs.Mail.Log.WriteLine, AddressOf Me.ProcessMailLog

    End Sub

    ''' <summary>
    ''' Called by the library for every log line; it forwards the line to the mail logger unless a
    ''' fetch has muted it.
    ''' </summary>
    Private Sub ProcessMailLog(pMessage As String)
        If Not DisableExcessiveLogging Then
            LoggerMail.Debug(pMessage)
        End If
    End Sub

#Region "Connect and Login to Servers"

    ''' <summary>
    ''' The caller supplies the SMTP client, and the same object is returned whether or not the
    ''' connection and login succeed. A failure is only logged, so callers can call Test_SMTPLogin
    ''' to find out whether the client is usable.
    ''' </summary>
    Public Function New_SMTPConnection(pSMTP As SMTP, pServer As String, pUsername As String, pPassword As String, pSecurity As EmailSecurity, Optional pPort As Integer = 0) As SMTP
        Try
            ' pPort is logged as passed, so the log shows 0 when the default port is chosen below.
            Logger.Info("Connecting to SMTP server [{0}:{1}] with user [{2}]", pServer, pPort, pUsername)
            Dim Port As Integer
            ' Port 0 means use the default: SSL gives 465 and any other security value gives 587.
            ' For example, (START_TLS, 0) connects on 587 and then upgrades, while (SSL, 2525)
            ' connects with implicit TLS on 2525.
            If pPort = 0 Then
                If pSecurity = EmailSecurity.SSL Then Port = 465 Else Port = 587
            Else
                Port = pPort
            End If
            Logger.Debug("Using Port [{0}] for connection", Port)
            If pSecurity = EmailSecurity.SSL Then
                Logger.Debug("Using SSL/TLS as Security Option")
                pSMTP.ConnectSSL(pServer, Port)
            Else
                Logger.Debug("Using STARTTLS as Security Option")
                pSMTP.Connect(pServer, Port)
                pSMTP.StartTLS()
            End If
            Logger.Debug("Connection to SMTP Server [{0}] established!", pServer)

            Logger.Debug("Logging in with user [{0}]", pUsername)
            pSMTP.UseBestLogin(pUsername, pPassword)
            Return pSMTP
        Catch ex As Exception
            Logger.Warn("Could not connect to server [{0}] with user [{1}]", pServer, pUsername)
            Logger.Error(ex)
            Return pSMTP
        End Try
    End Function

    ''' <summary>
    ''' Unlike the SMTP variant, this creates the client itself and rethrows on failure, so a
    ''' returned client has connected and passed UseBestLogin without error.
    ''' </summary>
    Public Function New_IMAPConnection(pServer As String, pUsername As String, pPassword As String, pSecurity As EmailSecurity, Optional pPort As Integer = 0) As IMAP
        Try

            Logger.Info("Connecting to IMAP server [{0}:{1}] with user [{2}]", pServer, pPort, pUsername)
            Dim Client As New IMAP
            Dim Port As Integer
            ' Port 0 picks 993 for SSL and 143 otherwise, so (START_TLS, 0) connects on 143 and
            ' then issues STARTTLS.
            If pPort = 0 Then
                If pSecurity = EmailSecurity.SSL Then Port = 993 Else Port = 143
            Else
                Port = pPort
            End If
            Logger.Debug("Using Port [{0}] for connection", Port)
            If pSecurity = EmailSecurity.SSL Then
                Logger.Debug("Using SSL/TLS as Security Option")
                Client.ConnectSSL(pServer, Port)
            Else
                Logger.Debug("Using STARTTLS as Security Option")
                Client.Connect(pServer, Port)
                Client.StartTLS()
            End If
            Logger.Debug("Connection to IMAP Server [{0}] established!", pServer)

            Logger.Debug("Logging in with user [{0}]", pUsername)
            Client.UseBestLogin(pUsername, pPassword)
            Return Client
        Catch ex As Exception
            Logger.Warn("Could not connect to server [{0}] with user [{1}]", pServer, pUsername)
            Logger.Error(ex)
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' The login is checked by selecting a folder: the result is True only if the server accepts
    ''' Select for pFolder. A missing folder therefore fails the test just like a rejected login.
    ''' </summary>
    Public Function Test_IMAPLogin(pClient As IMAP, Optional pFolder As String = "Inbox") As Boolean
        Logger.Info("Testing Login to IMAP Server")

        Try

            Logger.Debug("Fetching Folder [{0}]", pFolder)
            pClient.Select(pFolder)

            Logger.Debug("Test succeeded!")
            Return True

        Catch ex As Exception
            Logger.Warn("Login failed for IMAP server!")
            Logger.Error(ex)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Success means only that the server answered the extension query on this client. The list is
    ''' logged, and any exception, such as from an unconnected client, makes the result False.
    ''' </summary>
    Public Function Test_SMTPLogin(pClient As SMTP) As Boolean
        Logger.Info("Testing Login to SMTP Server")

        Try
            Dim Extensions = pClient.SupportedExtensions()
            Dim ExtensionsStr = (From ex As SmtpExtension In Extensions Select Extension = ex.ToString).ToArray()
            Logger.Debug("Supported Extensions: ")
            Logger.Debug(String.Join(", ", ExtensionsStr))

            Logger.Debug("Test succeeded!")
            Return True

        Catch ex As Exception
            Logger.Warn("Login failed for SMTP server!")
            Logger.Error(ex)
        End Try

        Return False
    End Function

#End Region

#Region "Processing Emails"

    ''' <summary>
    ''' Returns the parsed messages for every UID flagged Unseen in pFolder. The result is an empty
    ''' list when the folder has none or when Select or Search fails.
    ''' </summary>
    Public Function Get_IMAPMessages(pClient As IMAP, Optional pFolder As String = "Inbox") As List(Of IMail)
        Logger.Info("Fetching Messages in Folder [{0}]", pFolder)
        Dim ReturnMails As New List(Of IMail)

        Try
            Logger.Debug("Fetching Folder [{0}]", pFolder)
            pClient.Select(pFolder)

            Logger.Debug("Fetching Unseen UUIDs")
            DisableExcessiveLogging = True
            Dim uids = pClient.Search(Flag.Unseen)
            DisableExcessiveLogging = False

            Logger.Debug("Fetching Unseen Mails")
            ' Each message is downloaded as raw EML with logging muted and then parsed by the
            ' shared MailBuilder.
            For Each uid In uids

                DisableExcessiveLogging = True
                Dim EMLStr = pClient.GetMessageByUID(uid)
                DisableExcessiveLogging = False
                Dim MailMessage = MailBuilder.CreateFromEml(EMLStr)
                ReturnMails.Add(MailMessage)

            Next

            Logger.Debug("Emails fetched!")
            Return ReturnMails

        Catch ex As Exception
            ' Resets the flag so that an exception thrown between muting and unmuting does not
            ' leave library logging silenced for later calls.
            DisableExcessiveLogging = False
            Logger.Warn("Fetching messages for folder [{0}] failed!", pFolder)
            Logger.Error(ex)
        End Try

        ' The mails fetched before a failure are now seen on the server, so they are returned too.
        Return ReturnMails
    End Function

    ''' <summary>
    ''' Finds a message by its Message-ID header and not by UID. It searches all UIDs, downloads
    ''' only the envelopes, and then fetches the full body of just the first envelope that matches.
    ''' </summary>
    Public Function Get_IMAPMessage(pClient As IMAP, pMessageId As String, Optional pFolder As String = "Inbox") As IMail
        Logger.Info("Fetching Message [{0}]", pMessageId)
        Dim ReturnMail As IMail = Nothing

        Try
            Logger.Debug("Fetching Folder [{0}]", pFolder)
            pClient.Select(pFolder)

            Logger.Debug("Fetching UUIDs")
            Dim uids = pClient.Search(Flag.All)

            Logger.Debug("Fetching Mails")

            DisableExcessiveLogging = True
            Dim infos = pClient.GetMessageInfoByUID(uids)
            DisableExcessiveLogging = False

            ' The comparison is an exact string match against the envelope's MessageID. If nothing
            ' matches, ReturnMail stays Nothing and the method still logs success.
            Dim mail_info = infos.FirstOrDefault(Function(i) i.Envelope.MessageID = pMessageId)

            If mail_info IsNot Nothing Then

                DisableExcessiveLogging = True
                Dim EMLStr = pClient.GetMessageByUID(mail_info.UID.Value)
                DisableExcessiveLogging = False
                ReturnMail = MailBuilder.CreateFromEml(EMLStr)

            End If

            Logger.Debug("Email fetched!")
            Return ReturnMail

        Catch ex As Exception
            DisableExcessiveLogging = False
            Logger.Warn("Fetching message with MessageID [{0}] failed!", pMessageId)
            Logger.Error(ex)
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Sends a single plain text message from one sender address to one receiver. The result is
    ''' True only when the library reports Success; a failure status or an exception gives False.
    ''' </summary>
    Public Function Send_SMTPMessage(pClient As SMTP, pSender As String, pReceiver As String, pSubject As String, pBody As String) As Boolean
        Logger.Info("Sending Message with Subject [{0}]", pSubject)
        Try

            ' Creating a message manually
            Dim mb = New MailBuilder()
            mb.From.Add(New Headers.MailBox(pSender))
            mb.To.Add(New Headers.MailBox(pReceiver))
            mb.Subject = pSubject
            mb.Text = pBody
            Dim message = mb.Create()

            Dim rs As ISendMessageResult = pClient.SendMessage(message)
            If (rs.Status = SendMessageStatus.Success) Then
                Logger.Debug("Message sent successful!")
                Return True
            Else
                Logger.Warn("Message sending failed. Status: [{0}]", rs.Status)
            End If
        Catch ex As Exception
            Logger.Warn("Message sending failed.")
            Logger.Error(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' .msg files are parsed through their converted temp copy. Any extension other than .eml or
    ''' .msg passes Nothing to CreateFromEmlFile.
    ''' </summary>
    Public Function Load_Email(pFileName As String) As IMail
        Dim FilePath = MaybeConvert_MsgToEml(pFileName)
        Return MailBuilder.CreateFromEmlFile(FilePath)
    End Function

    ''' <summary>
    ''' Writes an attachment-free copy to the temp folder and returns its path, or Nothing on any
    ''' error. For example, C:\in\Report.msg with suffix _clean is first converted to a temp
    ''' Report.eml; the name Report_clean.eml is then built, cleaned and versioned under the temp
    ''' folder. The stripped copy is not added to TempFiles.
    ''' </summary>
    Public Function Remove_AttachmentsFromEmail(pFileName As String, Optional pSuffix As String = "") As String
        Try
            Dim FilePath = MaybeConvert_MsgToEml(pFileName)
            ' Add_FilenameSuffix returns only a file name without its folder, so the temp
            ' directory is combined here.
            Dim TargetFilePath As String = Path.Combine(Path.GetTempPath(), Add_FilenameSuffix(FilePath, pSuffix, ".eml"))
            Dim CleanTargetFilePath = FileEx.GetCleanPath(TargetFilePath)
            Dim VersionedTargetFilePath = FileEx.GetVersionedFilename(CleanTargetFilePath)
            Dim EMLMail = MailBuilder.CreateFromEmlFile(FilePath)
            EMLMail.RemoveAttachments()
            EMLMail.Save(VersionedTargetFilePath)
            Return VersionedTargetFilePath
        Catch ex As Exception
            Logger.Error(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Saves each attachment under its SafeFileName in the temp folder and returns the saved paths.
    ''' When an error occurs the returned list is empty, although files saved before the error stay
    ''' recorded in TempFiles.
    ''' </summary>
    Public Function Save_AttachmentsToDisk(pFileName As String) As List(Of String)
        Try
            Dim ReturnAttachments As New List(Of String)
            Dim FilePath = MaybeConvert_MsgToEml(pFileName)
            Dim EMLMail = MailBuilder.CreateFromEmlFile(FilePath)

            Dim TempDirectory = Path.GetTempPath()
            If EMLMail.Attachments.Count = 0 Then Return New List(Of String)

            For Each attachment In EMLMail.Attachments
                Dim attachment_name = Path.Combine(TempDirectory, attachment.SafeFileName)
                ' Versioning the name keeps two attachments with the same name in one mail from
                ' overwriting each other's path.
                Dim versioned_attachment_name = FileEx.GetVersionedFilename(attachment_name)
                attachment.Save(versioned_attachment_name)
                ReturnAttachments.Add(versioned_attachment_name)
                TempFiles.Add(versioned_attachment_name)
            Next

            Return ReturnAttachments
        Catch ex As Exception
            Logger.Error(ex)
            Return New List(Of String)
        End Try
    End Function

    ''' <summary>
    ''' Deletion failures are logged per file and do not stop the loop.
    ''' </summary>
    Public Sub Clear_TempFiles()
        Logger.Info("Cleaning [{0}] email temp files", TempFiles.Count)
        For Each tempFile In TempFiles
            Try
                System.IO.File.Delete(tempFile)
            Catch ex As Exception
                Logger.Warn("Could not clean temp file [{0}]", tempFile)
                Logger.Error(ex)
            End Try
        Next
    End Sub

    ''' <summary>
    ''' From.First throws on an empty sender list, and that lands in the Catch, so both a missing
    ''' sender and a null entry return Nothing.
    ''' </summary>
    Public Function Get_MessageSender(Mail As IMail) As String
        Try

            Dim Sender = Mail.From.First()
            If Sender Is Nothing Then
                Logger.Warn("Could not get MessageSender from Mail [{0}]", Mail.MessageID)
                Return Nothing
            End If

            Return Sender.Address

        Catch ex As Exception
            Logger.Warn("Could not get MessageSender from Mail [{0}]", Mail.MessageID)
            Logger.Error(ex)
            Return Nothing
        End Try
    End Function

    Public Function Get_MessageReceiver(Mail As IMail) As String
        Try

            ' To entries can be addresses that contain several mailboxes, so the first entry is
            ' expanded with GetMailboxes and its first mailbox address is returned.
            Dim MailAddress = Mail.To.FirstOrDefault()
            If MailAddress Is Nothing Then
                Logger.Warn("Could not get MessageReceiver from Mail [{0}]", Mail.MessageID)
                Return Nothing
            End If

            ' First throws when the entry has no mailboxes; the Catch then returns Nothing.
            Dim Receiver = MailAddress.GetMailboxes.First()
            If Receiver Is Nothing Then
                Logger.Warn("Could not get MessageReceiver from Mail [{0}]", Mail.MessageID)
                Return Nothing
            End If

            Return Receiver.Address

        Catch ex As Exception
            Logger.Error(ex)
            Return Nothing
        End Try
    End Function

#End Region

#Region "Conversion"

    ''' <summary>
    ''' Returns .eml paths unchanged, converts .msg files to a tracked temp .eml, and returns
    ''' Nothing for any other extension or a failed conversion.
    ''' </summary>
    Public Function Convert_ToEml(pFilePath As String) As String

        Return MaybeConvert_MsgToEml(pFilePath)

    End Function

    Private Function MaybeConvert_MsgToEml(pEmailFilePath As String) As String

        Dim fi As New FileInfo(pEmailFilePath)
        ' ToUpper makes the extension check case-insensitive, so report.Msg and REPORT.MSG are
        ' both converted.
        If fi.Extension.ToUpper() = ".EML" Then
            Return pEmailFilePath
        ElseIf fi.Extension.ToUpper() = ".MSG" Then
            Return DoConvertMsgToEmlFile(pEmailFilePath)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' The output goes to the temp folder under the cleaned source name with a versioned suffix.
    ''' The path is added to TempFiles only after Save succeeds, so a failed conversion leaves
    ''' nothing to clean and returns Nothing.
    ''' </summary>
    Private Function DoConvertMsgToEmlFile(pMsgFile As String) As String
        Try
            Logger.Debug("Converting Msg file to Eml: [{0}]", pMsgFile)
            Dim TempDirectory = Path.GetTempPath()
            Dim FilenameNoExt = Path.GetFileNameWithoutExtension(pMsgFile)
            Dim CleanFileName = RemoveInvalidCharacters(FilenameNoExt)
            Dim EmlPath = Path.Combine(TempDirectory, $"{CleanFileName}.eml")
            Dim VersionedEmlPath = FileEx.GetVersionedFilename(EmlPath)
            Logger.Debug("New Path for Eml file: [{0}]", VersionedEmlPath)

            ' Using disposes the converter once the EML has been saved, even when a step inside
            ' fails.
            Using converter As New MsgConverter(pMsgFile)
                Logger.Debug("Converter created")
                Dim mail = converter.CreateMessage()
                Logger.Debug("Message created")
                mail.Render()
                Logger.Debug("Message rendered")
                mail.Save(VersionedEmlPath)
                Logger.Debug("Message saved")
            End Using

            Logger.Info("Msg File successfully converted to Eml: [{0}]", VersionedEmlPath)
            TempFiles.Add(VersionedEmlPath)
            Return VersionedEmlPath

        Catch ex As Exception
            Logger.Warn("Converting Msg to Eml file failed!")
            Logger.Error(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' No return type is declared, so the result is an Object holding the string. pExtension may be
    ''' given with or without its dot: "eml" and ".eml" both give .eml. When pExtension is Nothing,
    ''' the original extension is kept.
    ''' </summary>
    Private Function Add_FilenameSuffix(pFilename As String, pSuffix As String, Optional pExtension As String = Nothing)
        'If FilePath is "C:\temp\report.pdf" and Suffix is "_new" function returns "report_new.pdf".
        Dim oFI As New FileInfo(pFilename)
        Dim fileExt As String = oFI.Extension
        If pExtension IsNot Nothing Then
            If Not pExtension.StartsWith(".") Then
                fileExt = $".{pExtension}"
            Else
                fileExt = pExtension
            End If
        End If

        Dim fileNameNoExt As String = Path.GetFileNameWithoutExtension(pFilename)
        Add_FilenameSuffix = $"{fileNameNoExt}{pSuffix}{fileExt}"
    End Function

#End Region

    ''' <summary>
    ''' SSL connects with TLS from the start; START_TLS, like any value other than SSL, connects in
    ''' plain text and then upgrades.
    ''' </summary>
    Public Enum EmailSecurity
        SSL = 0
        START_TLS = 1
    End Enum

End Class
