Imports CONFIG_APP

Public Class RegexTests
    Const First = "EMAIL_PROFILER - RemoveHTMLText", Second = "EMAIL_PROFILER - RemoveHTMLText1"

    <Fact>
    Public Sub Regexes_AreLoadedTestedOnHtmlAndSavedEach()
        Dim saved = Sql("SELECT FUNCTION_NAME, REGEX FROM TBDD_FUNCTION_REGEX")
        Try
            Using form = Open()
                form.TabControl1.SelectedIndex = 4
                Assert.Empty(Boxes)
                Assert.Equal(CStr(saved.Select($"FUNCTION_NAME = '{First}'")(0)("REGEX")), form.txtRegex1.Text)
                Assert.Equal(CStr(saved.Select($"FUNCTION_NAME = '{Second}'")(0)("REGEX")), form.txtRegex2.Text)
                form.txthtmlEmail.Text = "<p>Hallo&nbsp;<b>Welt</b></p>"
                Handle(form, "btnTestRegEx_Click")
                Assert.Equal("HalloWelt", form.txtResultRegEx.Text)

                form.txtRegex1.Text = "<[^>]+>"
                Handle(form, "btnsaveRegex_Click_1")
                form.txtRegex2.Text = "&nbsp;"
                Handle(form, "Button5_Click")
                Assert.StartsWith("Regex2 saved", form.tslblRefresh.Text)
                Assert.Equal({"<[^>]+>", "&nbsp;"}, {First, Second}.Select(Function(f) CStr(Sql("SELECT REGEX FROM TBDD_FUNCTION_REGEX WHERE FUNCTION_NAME = @p0", f).Rows(0)(0))))
            End Using
        Finally
            For Each row As DataRow In saved.Rows
                Sql("UPDATE TBDD_FUNCTION_REGEX SET REGEX = @p0 WHERE FUNCTION_NAME = @p1", row("REGEX"), row("FUNCTION_NAME"))
            Next
        End Try
    End Sub

    <Fact>
    Public Sub FewerThanTwoRegexRows_IsReported()
        Sql("UPDATE TBDD_FUNCTION_REGEX SET FUNCTION_NAME = 'test' WHERE FUNCTION_NAME = @p0", Second)
        Try
            Using form = Open()
                form.TabControl1.SelectedIndex = 4
                Assert.StartsWith("Error in Load Regex: ", Boxes.Single())
            End Using
        Finally
            Sql("UPDATE TBDD_FUNCTION_REGEX SET FUNCTION_NAME = @p0 WHERE FUNCTION_NAME = 'test'", Second)
        End Try
    End Sub

End Class
