Imports Independentsoft.Email.Mime

Public Class EmailTests
    Private ReadOnly Mail As New Email(NewLogConfig())

    <Fact>
    Public Sub TestIMAPLogin_needs_the_password_the_folder_and_a_server()
        Assert.True(Mail.TestIMAPLogin(Server, 993, User1, Pw1, "INBOX"))
        Assert.False(Mail.TestIMAPLogin(Server, 993, User1, "wrong", "INBOX"))
        Assert.False(Mail.TestIMAPLogin(Server, 993, User1, Pw1, "NoSuchFolder"))
        Assert.False(Mail.TestIMAPLogin(Server, 1, User1, Pw1))
    End Sub

    <Fact>
    Public Sub NewEmail_sends_one_mail_to_each_recipient()
        Purge(User1, Pw1)
        Purge(User2, Pw2)
        Dim Subject = Unique("NewEmail")
        Dim Attachment = Path.Combine(Path.GetTempPath(), Unique("att").Replace(" ", "") & ".pdf")
        File.WriteAllText(Attachment, "PDF")
        Assert.True(Mail.NewEmail(User1 & ";" & User2, Subject, "With attachment", User1, Server, 587, User1, Pw1, "SSL", "test", Attachment))
        Assert.True(Mail.NewEmail(User1, Subject, "Body", User1, Server, 587, User1, Pw1, "SSL", "test", "", True))
        File.Delete(Attachment)

        Dim ToTwo = WaitFor(User2, Pw2, Subject).Single()
        Assert.Equal(User2, ToTwo.To.Mailboxes.Single().Address)
        Assert.Equal("PDF", New StreamReader(DirectCast(ToTwo.Attachments.Single(), MimeKit.MimePart).Content.Open()).ReadToEnd())
        Dim ToOne = WaitFor(User1, Pw1, Subject, 2)
        Dim TestMail = ToOne.Single(Function(m) Not m.Attachments.Any())
        Assert.Contains("mailport: 587", TestMail.TextBody)
        Assert.DoesNotContain(Pw1, TestMail.TextBody)
        ' A recipient that is no address: False
        Assert.False(Mail.NewEmail("no address", Subject, "Body", User1, Server, 587, User1, Pw1, "SSL", "test"))
    End Sub

    <Fact>
    Public Sub FetchIMAPMessages_returns_the_unread_mails_and_leaves_them_unread()
        Purge(User1, Pw1)
        Dim Subject = Unique("Fetch")
        Deliver(NewMime(User1, Subject, "one"))
        WaitFor(User1, Pw1, Subject)

        Dim Fetched = Assert.Single(Mail.FetchIMAPMessages(Server, 993, User1, Pw1, "INBOX"))
        Assert.Equal(Subject, Fetched.Subject)
        Assert.Equal("a.txt", Fetched.GetAttachments().Single().GetFileName())
        Assert.Equal(1, UnseenCount(User1, Pw1))
        Assert.Null(Mail.FetchIMAPMessages(Server, 993, User1, "wrong", "INBOX"))
        MarkRead(User1, Pw1)
        Assert.Empty(Mail.FetchIMAPMessages(Server, 993, User1, Pw1, "INBOX"))
    End Sub

    <Fact>
    Public Sub WriteMessageToFile_writes_an_eml()
        Dim Message As New System.Net.Mail.MailMessage(User1, User2, "Written", "Body")
        Message.Attachments.Add(New System.Net.Mail.Attachment(New MemoryStream({1, 2, 3}), "a.bin"))
        Dim Eml = Path.GetTempFileName()
        Assert.True(Mail.WriteMessageToFile(Message, Eml))
        Dim Written = MimeKit.MimeMessage.Load(Eml)
        File.Delete(Eml)
        Assert.Equal("Written", Written.Subject)
        Assert.Equal("a.bin", Written.Attachments.Single().ContentDisposition.FileName)
    End Sub

    <Fact>
    Public Sub IMAP_COLLECT_takes_the_mails_with_a_subject_and_DELETE_EMAIL_removes_one()
        Purge(User2, Pw2)
        Dim Subject = Unique("Collect")
        Deliver(NewMime(User2, Nothing))
        Deliver(NewMime(User2, Subject, "one"))
        WaitFor(User2, Pw2, Nothing, 2)

        Dim Collected As ArrayList = Mail.IMAP_COLLECT("INBOX", Server, 143, User2, Pw2)
        Dim One As Message = Assert.Single(Collected)
        Assert.Equal(Subject, One.Subject)
        Assert.Null(Mail.IMAP_COLLECT("NoSuchFolder", Server, 143, User2, Pw2))

        Assert.True(Mail.DELETE_EMAIL("IMAP", One.MessageID, Server, 143, User2, Pw2))
        Assert.Empty(WaitFor(User2, Pw2, Subject, 0))
        Assert.Single(WaitFor(User2, Pw2, Nothing))
    End Sub
End Class
