Imports System.Net.Mail

''' <summary>
''' The profiler engine against the SQL Server stand-in (port EMLP_SQL_PORT, default 1433) and the
''' local mail servers. Each test inserts its own account, profile, processes and steps and
''' deletes them (and its history rows and files) after. One class: the tests run one by one.
''' </summary>
Public Class WorkerTests
    Implements IDisposable

    Private Shared ReadOnly ConString As String = $"Data Source=127.0.0.1,{If(Environment.GetEnvironmentVariable("EMLP_SQL_PORT"), "1433")};Initial Catalog=DD_ECM;User ID=sa;Password=sa"
    Private Const User As String = "prof1@profiler.test", Pw As String = "prof1pw"
    Private ReadOnly _id As String = Guid.NewGuid().ToString("N").Substring(0, 12)
    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "emlp-prof-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _log As LogConfig
    Private ReadOnly _db As clsDatabase
    Private ReadOnly _accountId, _profileId As Integer

    Public Sub New()
        _log = New LogConfig(LogConfig.PathType.CustomPath, Path.Combine(_dir, "Log"), Nothing, "Northwind Labs", "EMLProfiler.Tests", 1)
        _log.Debug = True
        _db = New clsDatabase(_log, ConString)
        Assert.True(_db.Init(ConString))
        Dim encrypted As String = New clsEncryption("ENCRYPTION_KEY_PLACEHOLDER", _log).EncryptData(Pw)
        _accountId = Insert("INSERT INTO TBDD_EMAIL_ACCOUNT (NAME, EMAIL_FROM, EMAIL_SMTP, EMAIL_USER, EMAIL_PW, PORT, PORT_IN) VALUES (@p0, @p1, '127.0.0.1', @p1, @p2, 25, 993)", _id, User, encrypted)
        _profileId = Insert("INSERT INTO TBEMLP_POLL_PROFILES (PROFILE_NAME, POLL_TYPE, EMAIL_CONF_ID) VALUES (@p0, 'IMAP', @p1)", _id, _accountId)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _db.Execute_non_Query("DELETE FROM TBEMLP_POLL_INDEXING_STEPS WHERE STEP_ID IN (SELECT S.GUID FROM TBEMLP_POLL_STEPS S JOIN TBEMLP_POLL_PROCESS P ON S.PROCESS_ID = P.GUID WHERE P.PROFILE_ID = @p0)", False, _profileId)
        _db.Execute_non_Query("DELETE FROM TBEMLP_POLL_STEPS WHERE PROCESS_ID IN (SELECT GUID FROM TBEMLP_POLL_PROCESS WHERE PROFILE_ID = @p0)", False, _profileId)
        _db.Execute_non_Query("DELETE FROM TBEMLP_POLL_PROCESS WHERE PROFILE_ID = @p0", False, _profileId)
        _db.Execute_non_Query("DELETE FROM TBEMLP_POLL_PROFILES WHERE GUID = @p0", False, _profileId)
        _db.Execute_non_Query("DELETE FROM TBDD_EMAIL_ACCOUNT WHERE GUID = @p0", False, _accountId)
        _db.Execute_non_Query("DELETE FROM TBEMLP_HISTORY WHERE EMAIL_MSGID = @p0", False, MsgId)
        ClassCurrent.TEMP_FILES.ForEach(AddressOf IO.File.Delete)
        Directory.Delete(_dir, True)
    End Sub

    Private ReadOnly Property MsgId As String
        Get
            Return $"<{_id}@profiler.test>"
        End Get
    End Property

    Private Function Insert(sql As String, ParamArray values() As Object) As Integer
        Return CInt(_db.Return_Datatable(sql & "; SELECT CAST(SCOPE_IDENTITY() AS INT)", values).Rows(0)(0))
    End Function

    ''' <summary>A process of the profile with one working step; its paths lie under _dir/name.</summary>
    Private Function AddProcess(name As String, keywords As String, Optional tempPath As String = Nothing, Optional deleteMail As Boolean = False, Optional wmImport As Boolean = False) As Integer
        Dim folder As String = Path.Combine(_dir, name)
        Dim processId As Integer = Insert("INSERT INTO TBEMLP_POLL_PROCESS (PROCESS_NAME, STEP_NAME, PROFILE_ID, COPY_2_HDD, PATH_ORIGINAL, PATH_EMAIL_TEMP, PATH_EMAIL_ERRORS, DELETE_MAIL, WM_IMPORT, WM_OBJEKTTYPE, WM_PATH, WM_FILE_NAME, WM_IDX_BODY_TEXT, WM_IDX_BODY_SUBSTR_LENGTH, SEQUENCE) " &
            "VALUES (@p0, 'Download Mail', @p1, 1, @p2, @p3, @p4, @p5, @p6, 'Email', '\Mail\In', 'Eingang', 'Body text', 10, 0)",
            name, _profileId, Path.Combine(folder, "original"), If(tempPath, Path.Combine(folder, "temp")), Path.Combine(folder, "errors"), deleteMail, wmImport)
        Dim stepId As Integer = Insert("INSERT INTO TBEMLP_POLL_STEPS (PROCESS_ID, STEP_NAME, KEYWORDS_BODY) VALUES (@p0, 'Download Mail', @p1)", processId, keywords)
        Insert("INSERT INTO TBEMLP_POLL_INDEXING_STEPS (STEP_ID, INDEXNAME, INDEXVALUE, SEQUENCE) VALUES (@p0, 'Process', 'second', 2)", stepId)
        Insert("INSERT INTO TBEMLP_POLL_INDEXING_STEPS (STEP_ID, INDEXNAME, INDEXVALUE, SEQUENCE) VALUES (@p0, 'From', 'first', 1)", stepId)
        Insert("INSERT INTO TBEMLP_POLL_INDEXING_STEPS (STEP_ID, INDEXNAME, INDEXVALUE, ACTIVE, SEQUENCE) VALUES (@p0, 'Subject', 'inactive', 0, 0)", stepId)
        Return processId
    End Function

    Private Function Files(name As String, folder As String) As String()
        Dim path As String = IO.Path.Combine(_dir, name, folder)
        Return If(Directory.Exists(path), Directory.GetFiles(path).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f).ToArray(), {})
    End Function

    Private Function History() As DataTable
        Return _db.Return_Datatable("SELECT * FROM TBEMLP_HISTORY WHERE EMAIL_MSGID = @p0 ORDER BY WORK_PROCESS", MsgId)
    End Function

    ''' <summary>An HTML mail with a text attachment; "invoice4711" is in its body only once the tags
    ''' and the entity are cleaned away.</summary>
    Private Function EmlFile() As String
        Dim file As String = Path.Combine(_dir, "local.eml")
        IO.File.WriteAllText(file, String.Join(vbCrLf,
            "From: sender@profiler.test", "To: " & User, "Subject: Invoice " & _id, "Message-ID: " & MsgId,
            "Date: Tue, 01 Jul 2025 10:00:00 +0000", "MIME-Version: 1.0", "Content-Type: multipart/mixed; boundary=""b1""", "",
            "--b1", "Content-Type: text/html; charset=utf-8", "", "<html><body><p>Please pay <b>invoice</b>&nbsp;4711 now</p></body></html>",
            "--b1", "Content-Type: text/plain; name=""invoice.txt""", "Content-Disposition: attachment; filename=""invoice.txt""", "", "4711",
            "--b1--", ""))
        Return file
    End Function

    Private Sub Run(Optional localFile As String = Nothing, Optional useWM As Boolean = False)
        Dim worker As New clsWorker(_log, ConString, _profileId, "", "", "", "", useWM, _accountId, "Tests", If(localFile, ""))
        worker.Start_WorkingProfiles(localFile IsNot Nothing)
    End Sub

    <Fact>
    Public Sub Worker_on_a_local_mail_works_the_matching_processes_once()
        AddProcess("Matches", "nothing here;INVOICE4711")
        AddProcess("NoMatch", "credit note")
        AddProcess("Attachment Sniffer", "")
        Dim blocker As String = Path.Combine(_dir, "blocker")
        IO.File.WriteAllText(blocker, "")
        AddProcess("Fails", "", tempPath:=Path.Combine(blocker, "temp"))
        Dim file As String = EmlFile()

        Run(file)
        Dim rows As DataTable = History()
        Assert.Equal({"Attachment Sniffer", "Matches"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("WORK_PROCESS").ToString()))
        Assert.Equal("Invoice " & _id, rows.Rows(1)("EMAIL_SUBJECT"))
        Assert.Equal("Please pay invoice4711 now", rows.Rows(1)("EMAIL_BODY"))
        Assert.Equal(New DateTime(2025, 7, 1, 10, 0, 0, DateTimeKind.Utc).ToLocalTime(), rows.Rows(1)("EMAIL_DATE"))
        Assert.Equal({$"Invoice {_id}.eml"}, Files("Matches", "temp"))
        Assert.Equal(IO.File.ReadAllText(file), IO.File.ReadAllText(Path.Combine(_dir, "Matches", "original", $"Invoice {_id}.eml")))
        Assert.Empty(Files("NoMatch", "temp"))
        Assert.Equal({"invoice.txt"}, Files("Attachment Sniffer", "temp"))
        Assert.Equal({$"Invoice {_id}.eml"}, Files("Fails", "errors"))
        Assert.False(IsDBNull(_db.Return_Datatable("SELECT LAST_TICK FROM TBEMLP_POLL_PROFILES WHERE GUID = @p0", _profileId).Rows(0)(0)))

        Run(file)
        Assert.Equal(2, History().Rows.Count)
        Assert.Single(Files("Matches", "temp"))
    End Sub

    <Fact>
    Public Sub Worker_saves_a_mail_and_an_attachment_whose_names_are_no_file_names()
        AddProcess("Save", "")
        AddProcess("Attachment Sniffer", "")
        Dim file As String = Path.Combine(_dir, "names.eml")
        IO.File.WriteAllText(file, String.Join(vbCrLf,
            "From: sender@profiler.test", "Subject: Rechnung 12/2026", "Message-ID: " & MsgId, "Date: Tue, 01 Jul 2025 10:00:00 +0000",
            "MIME-Version: 1.0", "Content-Type: multipart/mixed; boundary=""b1""", "",
            "--b1", "Content-Type: text/plain", "", "Hello",
            "--b1", "Content-Type: application/octet-stream", "Content-Disposition: attachment", "", "data", "--b1--", ""))

        Run(file)
        Assert.Equal(2, History().Rows.Count)
        Assert.Equal({"Rechnung 122026.eml"}, Files("Save", "temp"))
        Assert.Equal({"attachment"}, Files("Attachment Sniffer", "temp"))
    End Sub

    <Fact>
    Public Sub Worker_imports_into_windream_with_the_indexing_steps()
        Dim conf As String = Path.Combine(_dir, "windream.conf")
        IO.File.WriteAllLines(conf, {"Root=store", "Email=From;Process;Body text"})
        Environment.SetEnvironmentVariable("WINDREAM_STANDIN_CONF", conf)
        Try
            Dim windream As New clsWindream_allgemein(_log)
            Assert.Equal({"Email"}, windream.GetObjecttypesAsStrings())
            Assert.Equal({"From", "Process", "Body text"}, windream.GetIndicesByObjecttype("Email"))

            Dim processId As Integer = AddProcess("Import", "", wmImport:=True)
            Run(EmlFile(), useWM:=True)
            Dim stored As String = Path.Combine(_dir, "store", "Mail", "In", "Eingang.eml")
            Assert.True(IO.File.Exists(stored))
            Assert.Equal({"Objecttype=Email", "From=first", "Process=second", "Body text=Please pay"}, IO.File.ReadAllLines(stored & ".idx"))

            ' An index the object type lacks fails the import: the mail goes into the error path.
            _db.Execute_non_Query("UPDATE TBEMLP_POLL_PROCESS SET WM_IDX_BODY_TEXT = 'Nope' WHERE GUID = @p0", False, processId)
            _db.Execute_non_Query("DELETE FROM TBEMLP_HISTORY WHERE EMAIL_MSGID = @p0", False, MsgId)
            Run(EmlFile(), useWM:=True)
            Assert.Equal({$"Invoice {_id}.eml"}, Files("Import", "errors"))
        Finally
            Environment.SetEnvironmentVariable("WINDREAM_STANDIN_CONF", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub Worker_on_the_IMAP_inbox_works_and_deletes_the_mail()
        AddProcess("Inbox", _id, deleteMail:=True)
        Using smtp As New SmtpClient("127.0.0.1", 25), mail As New MailMessage("sender@profiler.test", User, "Inbox " & _id, $"<p>Mail <i>{_id}</i></p>")
            mail.IsBodyHtml = True
            mail.Headers.Add("Message-ID", MsgId)
            smtp.Send(mail)
        End Using
        Dim mailbox As New clsEmail(_log)
        Dim arrived As Func(Of Boolean) = Function() mailbox.Collect("IMAP", "127.0.0.1", 993, User, Pw).Any(Function(m) m.MessageID = MsgId)
        For i As Integer = 1 To 40
            If arrived() Then Exit For
            Threading.Thread.Sleep(250)
        Next
        Try
            Run()
            Assert.Equal("Mail " & _id, Assert.Single(History().Rows.Cast(Of DataRow))("EMAIL_BODY").ToString().TrimEnd())
            Assert.Equal({$"Inbox {_id}.eml"}, Files("Inbox", "temp"))
            Assert.Contains("Message-ID: " & MsgId, IO.File.ReadAllText(Path.Combine(_dir, "Inbox", "temp", $"Inbox {_id}.eml")), StringComparison.OrdinalIgnoreCase)
            Assert.False(arrived())
        Finally
            mailbox.Delete("IMAP", MsgId, "127.0.0.1", 993, User, Pw)
        End Try
    End Sub

    <Fact>
    Public Sub Encryption_round_trip_needs_the_same_key()
        Dim encrypted As String = New clsEncryption("key one", _log).EncryptData("pässwort")
        Assert.NotEqual("pässwort", encrypted)
        Assert.Equal("pässwort", New clsEncryption("key one", _log).DecryptData(encrypted))
        Assert.NotEqual("pässwort", New clsEncryption("key two", _log).DecryptData(encrypted))
    End Sub

    <Fact>
    Public Sub Database_Init_loads_the_interval_and_fails_on_an_unreachable_server()
        ClassCurrent.TIMER_INTERVALL = -1
        Assert.True(_db.Init(ConString))
        Assert.Equal(CInt(_db.Return_Datatable("SELECT CHECK_INTERVALL_MINUTES FROM TBEMLP_CONFIG WHERE GUID = 1").Rows(0)(0)), ClassCurrent.TIMER_INTERVALL)
        Assert.False(New clsDatabase(_log, "").Init("Data Source=127.0.0.1,1;Initial Catalog=DD_ECM;User ID=sa;Password=sa;Connect Timeout=3"))
    End Sub
End Class
