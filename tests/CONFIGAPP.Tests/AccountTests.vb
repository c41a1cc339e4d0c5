Imports System.Text.RegularExpressions
Imports CONFIG_APP

Public Class AccountTests

    <Fact>
    Public Sub Account_IsSavedWithItsPasswordEncrypted_SendsATestMail_TestsImapAndCountsUnseenMails()
        Dim name = "test " & Guid.NewGuid().ToString("N")
        Try
            Using form = Open()
                form.TabControl1.SelectedIndex = 3
                Pump(200)
                form.BindingNavigatorAddNewItem1.PerformClick()
                form.NAMETextBox.Text = name
                form.EMAIL_FROMTextBox.Text = "cfg1@profiler.test"
                form.EMAIL_SMTPTextBox.Text = "127.0.0.1"
                form.EMAIL_USERTextBox.Text = "cfg1@profiler.test"
                form.PORTTextBox.Text = "465"
                form.PORT_INTextBox.Text = "993"
                form.AUTH_TYPEComboBox.SelectedItem = "SSL"
                form.txtnewpasswort.Text = "cfg1pw"
                Handle(form, "Button4_Click")
                Assert.True(Boxes.Count = 1, String.Join(" | ", Boxes))
                Assert.Equal({"Passwort was encrypted!"}, Boxes)
                Dim row = Sql("SELECT * FROM TBDD_EMAIL_ACCOUNT WHERE NAME = @p0", name).Rows(0)
                Assert.NotEqual("cfg1pw", CStr(row("EMAIL_PW")))
                Assert.Equal("SSL", CStr(row("AUTH_TYPE")))
                Assert.True(WaitFor(Function() form.EMAILIDTextBox.Text = CStr(row("GUID"))))

                form.txtTestmail.Text = "cfg1@profiler.test"
                Handle(form, "btnsendtestmail_Click")
                Assert.Equal("Email was send successfully.", Boxes.Last())
                Pump(2000)
                Handle(form, "btntestImap_Click")
                Assert.Equal("IMAP-Test Successful!", Boxes.Last())
                form.btnCheckIMAPObjects.PerformClick()
                Pump(500)
                Dim count = Regex.Match(Boxes.Last(), "^IMAP-Folder contained \[(\d+)\] unseen Objects!$")
                Assert.True(count.Success AndAlso CInt(count.Groups(1).Value) >= 1, Boxes.Last())

                form.PORTTextBox.Text = ""
                Handle(form, "btnsendtestmail_Click")
                Assert.Equal("The port must be a number.", Boxes.Last())
            End Using
        Finally
            Sql("DELETE FROM TBDD_EMAIL_ACCOUNT WHERE NAME = @p0", name)
        End Try
    End Sub

End Class
