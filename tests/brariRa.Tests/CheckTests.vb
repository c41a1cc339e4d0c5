Imports System.Data.SqlClient
Imports System.Reflection

''' <summary>
''' The attachment check run through Form1's own "Run Email_Check" handler on .eml files made here,
''' against the SQL Server stand-in (port from EMLP_SQL_PORT, default 1433).
''' </summary>
Public Class CheckTests
    Implements IDisposable

    Private Shared ReadOnly ConString As String = $"Data Source=127.0.0.1,{If(Environment.GetEnvironmentVariable("EMLP_SQL_PORT"), "1433")};Initial Catalog=DD_ECM;User ID=sa;Password=sa"

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "brariRa-test-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _mails As String = Path.Combine(_dir, "mails")
    Private ReadOnly _temp As String = Path.Combine(_dir, "temp")
    Private ReadOnly _id As String = Guid.NewGuid().ToString("N")
    Private ReadOnly _rows As New List(Of String)

    Public Sub New()
        Directory.CreateDirectory(_mails)
        Directory.CreateDirectory(_temp)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Execute("DELETE FROM IDB.DBO.TBIDB_DOC_INFO WHERE FILENAME_EXT = @name", _rows.ToArray())
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub Check_ListsEachOutcome_AndSavesTheMissingAsMessageIdTildeCleanName()
        File.WriteAllText(Path.Combine(_mails, "note.txt"), "no mail")
        WriteMail("one.eml", $"{_id}@profiler.test", "Q1 Report (v2).pdf", "known.docx", "before.xlsx")
        AddRow($"{_id}@profiler.test~known.docx")
        File.WriteAllText(Path.Combine(_temp, $"{_id}@profiler.test~before.xlsx"), "saved before")

        Dim lines = RunCheck()

        Assert.Equal("Wrong file extension note.txt", lines.Single(Function(l) l.StartsWith("Wrong")))
        Assert.Equal({"Working on email from: sender@profiler.test...Subject: Check one.eml",
                      "  Working on Attachment [Q1 Report (v2).pdf]",
                      "  ## Attachment NOT EXISTING ##",
                      "  Working on Attachment [known.docx]",
                      "  ALL OK! EXISTING",
                      "  Working on Attachment [before.xlsx]",
                      "  ## Attachment NOT EXISTING ##",
                      $"EXATTMNT - Attachment ({Path.Combine(_temp, $"{_id}@profiler.test~before.xlsx")}) already existing!"}, lines.Where(Function(l) Not l.StartsWith("Wrong")))
        Assert.Equal("data Q1 Report (v2).pdf", File.ReadAllText(Path.Combine(_temp, $"{_id}@profiler.test~Q1Reportv2.pdf")))
        Assert.Equal("saved before", File.ReadAllText(Path.Combine(_temp, $"{_id}@profiler.test~before.xlsx")))
        Assert.Equal(2, Directory.GetFiles(_temp).Length)
    End Sub

    <Fact>
    Public Sub Check_TakesOnlyOfficeAndPdfAttachments_AndSkipsANameLeavingTheTempFolder()
        WriteMail("ext.eml", $"{_id}@profiler.test", "a.pdf", "b.XLS", "c.xlsx", "d.doc", "e.docx", "f.ppt", "g.pptx", "h.txt", "i.zip", "j.pdf.exe")
        WriteMail("out.eml", $"../../{_id}@profiler.test", "escape.pdf")

        Dim lines = RunCheck()

        Assert.Equal({"a.pdf", "b.XLS", "c.xlsx", "d.doc", "e.docx", "escape.pdf", "f.ppt", "g.pptx"},
                     lines.Where(Function(l) l.StartsWith("  Working on Attachment")).Select(Function(l) l.Split("["c)(1).TrimEnd("]"c)).OrderBy(Function(n) n))
        Assert.Equal(7, Directory.GetFiles(_temp).Length)
        Assert.False(File.Exists(Path.Combine(_temp, $"../../{_id}@profiler.test~escape.pdf")))
    End Sub

    ' Starts Form1 with the folders and connection set, clicks "Run Email_Check" through its handler
    ' and returns the lines of its list.
    Private Function RunCheck() As String()
        Dim settings = Global.brariRa.My.MySettings.Default
        settings("DD_ECM_CONSTRING") = ConString
        settings.CURR_CHECK_PATH = _mails
        settings.Temppath = _temp
        Using form As New Global.brariRa.Form1()
            form.Show()
            GetType(Global.brariRa.Form1).GetMethod("BarButtonItem2_ItemClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, {Nothing, Nothing})
            Return form.ListBox1.Items.Cast(Of String)().ToArray()
        End Using
    End Function

    Private Sub WriteMail(name As String, messageId As String, ParamArray attachments As String())
        Dim mail As New Text.StringBuilder($"From: sender@profiler.test{vbCrLf}To: check@profiler.test{vbCrLf}Subject: Check {name}{vbCrLf}Message-ID: <{messageId}>{vbCrLf}MIME-Version: 1.0{vbCrLf}Content-Type: multipart/mixed; boundary=""b""{vbCrLf}{vbCrLf}--b{vbCrLf}Content-Type: text/plain{vbCrLf}{vbCrLf}Hello{vbCrLf}")
        For Each attachment In attachments
            mail.Append($"--b{vbCrLf}Content-Type: application/octet-stream{vbCrLf}Content-Disposition: attachment; filename=""{attachment}""{vbCrLf}Content-Transfer-Encoding: base64{vbCrLf}{vbCrLf}{Convert.ToBase64String(Text.Encoding.ASCII.GetBytes("data " & attachment))}{vbCrLf}")
        Next
        File.WriteAllText(Path.Combine(_mails, name), mail.Append("--b--" & vbCrLf).ToString())
    End Sub

    Private Sub AddRow(name As String)
        _rows.Add(name)
        Execute("INSERT INTO IDB.DBO.TBIDB_DOC_INFO (FILENAME_EXT) VALUES (@name)", name)
    End Sub

    Private Shared Sub Execute(sql As String, ParamArray names As String())
        Using connection As New SqlConnection(ConString)
            connection.Open()
            For Each name In names
                Using command As New SqlCommand(sql, connection)
                    command.Parameters.AddWithValue("@name", name)
                    command.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Class
