Imports Limilabs.Client.SMTP
Imports SSL = SelviRex.Modules.Messaging.Email2.EmailSecurity

Public Class Email2Tests
    Private ReadOnly Mail As New Email2(NewLogConfig())

    <Fact>
    Public Sub Connects_on_the_default_ports_of_each_security_and_tests_the_logins()
        For Each Sec In {SSL.SSL, SSL.START_TLS}
            Dim Imap = Mail.New_IMAPConnection(Server, User2, Pw2, Sec)
            Assert.True(Mail.Test_IMAPLogin(Imap, "INBOX"))
            Assert.False(Mail.Test_IMAPLogin(Imap, "NoSuchFolder"))
            Imap.Close()
            Dim Client = Mail.New_SMTPConnection(New Smtp, Server, User2, Pw2, Sec)
            Assert.True(Mail.Test_SMTPLogin(Client))
            Client.Close()
        Next
        ' A wrong password: the IMAP connection throws, the SMTP test fails.
        Assert.ThrowsAny(Of Exception)(Function() Mail.New_IMAPConnection(Server, User2, "wrong", SSL.SSL))
        Assert.False(Mail.Test_SMTPLogin(Mail.New_SMTPConnection(New Smtp, Server, User2, "wrong", SSL.START_TLS)))
    End Sub

    <Fact>
    Public Sub Sends_then_fetches_unseen_mails_and_one_by_MessageID()
        Purge(User2, Pw2)
        Dim Subject = Unique("Email2")
        Dim Client = Mail.New_SMTPConnection(New Smtp, Server, User2, Pw2, SSL.SSL)
        Assert.True(Mail.Send_SMTPMessage(Client, User1, User2, Subject, "Hello"))
        Client.Close()
        WaitFor(User2, Pw2, Subject)

        Dim Imap = Mail.New_IMAPConnection(Server, User2, Pw2, SSL.START_TLS)
        Dim Sent = Assert.Single(Mail.Get_IMAPMessages(Imap))
        Assert.Equal(User1, Mail.Get_MessageSender(Sent))
        Assert.Equal(User2, Mail.Get_MessageReceiver(Sent))
        Assert.Empty(Mail.Get_IMAPMessages(Imap, "INBOX"))
        Assert.Equal(Sent.MessageID, Mail.Get_IMAPMessage(Imap, Sent.MessageID).MessageID)
        Assert.Null(Mail.Get_IMAPMessage(Imap, "none@profiler.test"))
        Imap.Close()
    End Sub

    <Fact>
    Public Sub Works_on_eml_and_msg_files()
        Dim Name = Unique("mail").Replace(" ", "_")
        Dim Dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Name)).FullName
        Dim Eml = Path.Combine(Dir, Name & ".eml")
        NewMime(User1, "Files", "one", "two").WriteTo(Eml)

        Dim Loaded = Mail.Load_Email(Eml)
        Assert.Equal(User2, Mail.Get_MessageSender(Loaded))
        Assert.Equal(User1, Mail.Get_MessageReceiver(Loaded))
        Dim Saved = Mail.Save_AttachmentsToDisk(Eml)
        Assert.Equal({"one", "two"}, Saved.Select(Function(f) File.ReadAllText(f)))
        Dim Clean = Mail.Remove_AttachmentsFromEmail(Eml, "_clean")
        Assert.Equal(Path.Combine(Path.GetTempPath(), Name & "_clean.eml"), Clean)
        Assert.Empty(Mail.Load_Email(Clean).Attachments)
        Assert.Equal(2, Mail.Load_Email(Eml).Attachments.Count)

        Dim Msg = Path.Combine(Dir, Name & ".msg")
        Using Outlook As New MsgKit.Email(New MsgKit.Sender(User2, "Two"), "From Outlook")
            Outlook.Recipients.AddTo(User1, "One")
            Outlook.BodyText = "Hello"
            Outlook.Attachments.Add(Eml)
            Outlook.Save(Msg)
        End Using
        Dim Converted = Mail.Convert_ToEml(Msg)
        Assert.Equal(Path.Combine(Path.GetTempPath(), Name & ".eml"), Converted)
        Dim FromMsg = Mail.Load_Email(Msg)
        Assert.Equal(User2, Mail.Get_MessageSender(FromMsg))
        Assert.Equal(User1, Mail.Get_MessageReceiver(FromMsg))
        Assert.Equal(Name & ".eml", FromMsg.Attachments.Single().SafeFileName)

        Mail.Clear_TempFiles()
        Assert.False(Saved.Concat({Converted}).Any(Function(f) File.Exists(f)))

        ' Neither .eml nor .msg
        Dim Txt = Path.Combine(Dir, "mail.txt")
        File.Copy(Eml, Txt)
        Assert.Null(Mail.Convert_ToEml(Txt))
        Assert.Null(Mail.Remove_AttachmentsFromEmail(Txt))
        Assert.Empty(Mail.Save_AttachmentsToDisk(Txt))
        Assert.ThrowsAny(Of Exception)(Function() Mail.Load_Email(Txt))
        File.Delete(Clean)
        Directory.Delete(Dir, True)
    End Sub
End Class

Public Class LimilabTests
    Private ReadOnly Lab As New Limilab(NewLogConfig())

    <Fact>
    Public Sub Sends_test_mails_and_counts_the_unseen_ones()
        Purge(User1, Pw1)
        Purge(User2, Pw2)
        Dim Subject = Unique("Limilab")
        Assert.True(Lab.NewSMTPEmail(User1 & ";" & User2, Subject, "body", User1, Server, 465, User1, Pw1, "SSL", "test", "", "", True))
        Assert.True(Lab.NewSMTPEmail(User1, Subject, "plain body", User1, Server, 587, User1, Pw1, "TLS", "test", "", "", False))
        Dim Mails = WaitFor(User1, Pw1, Subject, 2)
        Assert.Contains("mailport: 465", Mails.First(Function(m) m.HtmlBody.Contains("mailport")).HtmlBody)
        Assert.Contains(Mails, Function(m) m.HtmlBody.Trim() = "plain body")
        Assert.Single(WaitFor(User2, Pw2, Subject).Single().To)

        Assert.True(Lab.InitIMAP(True, Server, 993, User1, Pw1, "SSL", "INBOX"))
        Assert.True(Lab.IMAPTestLogin())
        Assert.Equal(2, Lab.IMAPGetUnseenMessageIDs().Count)
        Lab.CloseImap()
        Assert.True(Lab.InitIMAP(False, Server, 143, User1, Pw1, "TLS", "NoSuchFolder"))
        Assert.False(Lab.IMAPTestLogin())

        ' A wrong password
        Assert.False(Lab.InitIMAP(True, Server, 143, User1, "wrong", "TLS", "INBOX"))
        Assert.False(Lab.IMAPTestLogin())
        Assert.Null(Lab.IMAPGetUnseenMessageIDs())
        Assert.False(Lab.NewSMTPEmail(User1, Subject, "body", User1, Server, 587, User1, "wrong", "TLS", "test", "", "", True))
    End Sub
End Class
