Imports MailKit
Imports MailKit.Net.Imap
Imports MailKit.Search
Imports MimeKit

' Tests share the msg1/msg2 mailboxes: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The local mail servers (tests/mail) and what the tests set up and look at there, through MailKit.</summary>
Friend Module Mailboxes
    Public Const Server = "127.0.0.1"
    Public Const User1 = "msg1@profiler.test", Pw1 = "msg1pw", User2 = "msg2@profiler.test", Pw2 = "msg2pw"

    Public Function NewLogConfig() As LogConfig
        Dim Config As New LogConfig(LogConfig.PathType.CustomPath, Path.Combine(Path.GetTempPath(), "msgtests-log"), Nothing, "Northwind Labs", "MessagingTests", 1)
        Config.Debug = True
        Return Config
    End Function

    Public Function Unique(pPrefix As String) As String
        Return pPrefix & " " & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    Private Function WithInbox(Of T)(pUser As String, pPassword As String, pWork As Func(Of IMailFolder, T)) As T
        Using Client As New ImapClient()
            Client.Connect(Server, 993, True)
            Client.Authenticate(pUser, pPassword)
            Client.Inbox.Open(FolderAccess.ReadWrite)
            Return pWork(Client.Inbox)
        End Using
    End Function

    ''' <summary>Deletes every mail of the inbox.</summary>
    Public Sub Purge(pUser As String, pPassword As String)
        WithInbox(pUser, pPassword, Function(f) As Boolean
                                        If f.Count > 0 Then f.AddFlags(f.Search(SearchQuery.All), MessageFlags.Deleted, True) : f.Expunge()
                                        Return True
                                    End Function)
    End Sub

    ''' <summary>Marks every mail of the inbox read.</summary>
    Public Sub MarkRead(pUser As String, pPassword As String)
        WithInbox(pUser, pPassword, Function(f) As Boolean
                                        f.AddFlags(f.Search(SearchQuery.All), MessageFlags.Seen, True)
                                        Return True
                                    End Function)
    End Sub

    ''' <summary>The mails of the inbox with the subject (all when Nothing; left unread), waiting up to 15 s for pCount of them.</summary>
    Public Function WaitFor(pUser As String, pPassword As String, pSubject As String, Optional pCount As Integer = 1) As List(Of MimeMessage)
        For i = 1 To 60
            Dim Found = WithInbox(pUser, pPassword, Function(f) f.Search(If(pSubject Is Nothing, SearchQuery.All, SearchQuery.SubjectContains(pSubject))).Select(Function(u) f.GetMessage(u)).ToList())
            If Found.Count >= pCount Then Return Found
            Threading.Thread.Sleep(250)
        Next
        Throw New TimeoutException("No mail " & pSubject)
    End Function

    Public Function UnseenCount(pUser As String, pPassword As String) As Integer
        Return WithInbox(pUser, pPassword, Function(f) f.Search(SearchQuery.NotSeen).Count)
    End Function

    ''' <summary>A mail from msg2 (without a Subject header when pSubject is Nothing) with an attachment "a.txt" for each content, as MimeKit writes it.</summary>
    Public Function NewMime(pTo As String, pSubject As String, ParamArray pAttachments As String()) As MimeMessage
        Dim Body As New BodyBuilder With {.TextBody = "Hello"}
        For Each Content In pAttachments
            Body.Attachments.Add("a.txt", System.Text.Encoding.UTF8.GetBytes(Content))
        Next
        Dim Mail As New MimeMessage With {.Subject = If(pSubject, ""), .Body = Body.ToMessageBody()}
        If pSubject Is Nothing Then Mail.Headers.Remove(HeaderId.Subject)
        Mail.From.Add(MailboxAddress.Parse(User2))
        Mail.To.Add(MailboxAddress.Parse(pTo))
        Return Mail
    End Function

    ''' <summary>Delivers a mail over plain SMTP (port 25).</summary>
    Public Sub Deliver(pMail As MimeMessage)
        Using Client As New MailKit.Net.Smtp.SmtpClient()
            Client.Connect(Server, 25, Security.SecureSocketOptions.None)
            Client.Send(pMail)
        End Using
    End Sub
End Module
