Imports System.Net.Mail
Imports CONFIG_APP

Public Class RunTests

    <Fact>
    Public Sub ManualRun_WorksTheMailboxOfTheChosenProfile_AndShowsProgressCompletionAndHistory()
        Dim subject = "run " & Guid.NewGuid().ToString("N")
        Using smtp As New SmtpClient("127.0.0.1", 25)
            smtp.Send("cfg1@profiler.test", "cfg2@profiler.test", subject, "Dies ist eine Rechnung.")
        End Using
        Dim account = NewAccount("cfg2")
        Dim folder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), subject)).FullName
        Dim profile = NewProfile(account, folder, deleteMail:=True)
        Dim leftOver = Path.Combine(Path.GetTempPath(), "EMLP_left.eml"), otherProgram = Path.Combine(Path.GetTempPath(), "other program.tmp")
        File.WriteAllText(leftOver, "")
        File.WriteAllText(otherProgram, "")
        Try
            Using form = Open()
                SelectRow(form.TBEMLP_POLL_PROFILESBindingSource, profile)
                Handle(form, "tsbtnRunProfiles_Click")
                Assert.True(form.ToolStripProgressBar1.Visible)
                Assert.False(form.tsbtnRunProfiles.Enabled)
                Assert.True(WaitFor(Function() Boxes.Count > 0, 60))
                Assert.Equal({"Manual Run completed!"}, Boxes)
                Assert.False(form.ToolStripProgressBar1.Visible)
                Assert.True(form.tsbtnRunProfiles.Enabled AndAlso form.tsbtnRunLocalMail.Enabled)
                Assert.Equal("ProcessManager", CStr(Sql("SELECT WORK_PROCESS FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", subject).Rows(0)(0)))
                Assert.Single(Directory.GetFiles(folder))
                Assert.False(File.Exists(leftOver))
                Assert.True(File.Exists(otherProgram))
            End Using
        Finally
            File.Delete(otherProgram)
            Sql("DELETE FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", subject)
            Remove(profile, account)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub ManualRun_WorksTheChosenEmlFile()
        Dim subject = "eml " & Guid.NewGuid().ToString("N")
        Dim eml = Path.Combine(Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), subject)).FullName, "mail.eml")
        File.WriteAllText(eml, $"From: cfg1@profiler.test{vbCrLf}To: cfg2@profiler.test{vbCrLf}Subject: {subject}{vbCrLf}Message-ID: <{Guid.NewGuid():N}@profiler.test>{vbCrLf}" &
                               $"Date: {Now.ToUniversalTime():R}{vbCrLf}Content-Type: text/plain{vbCrLf}{vbCrLf}Rechnung{vbCrLf}")
        Dim account = NewAccount("cfg2")
        Dim folder = Path.GetDirectoryName(eml)
        Dim profile = NewProfile(account, folder)
        Try
            Using form = Open()
                SelectRow(form.TBEMLP_POLL_PROFILESBindingSource, profile)
                FileToOpen = eml
                Handle(form, "tsbtnRunLocalMail_Click")
                Assert.True(WaitFor(Function() Boxes.Count > 0, 60))
                Assert.Equal({"Manual Run completed!"}, Boxes)
                Assert.Equal(1, Sql("SELECT * FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", subject).Rows.Count)
            End Using
        Finally
            FileToOpen = Nothing
            Sql("DELETE FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", subject)
            Remove(profile, account)
            Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub NonNumericAccountId_BlocksBothRuns()
        Using form = Open()
            form.ToolStripEmailAccountID.Text = "Choose Email-Config"
            Handle(form, "tsbtnRunProfiles_Click")
            Handle(form, "tsbtnRunLocalMail_Click")
            Assert.Equal({"Choose an email-Profile before running processes!", "Choose an email-Profile before running processes!"}, Boxes)
            Assert.False(form.BackgroundWorker1.IsBusy)
        End Using
    End Sub

End Class
