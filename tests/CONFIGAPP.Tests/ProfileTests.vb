Imports CONFIG_APP

Public Class ProfileTests

    <Fact>
    Public Sub Start_LoadsTheProfilesWithTheirProcessesStepsIndexingStepsAndTheAccounts()
        Dim account = NewAccount("cfg2")
        Dim profile = NewProfile(account, Path.GetTempPath())
        Try
            Using form = Open()
                Assert.Empty(Boxes)
                SelectRow(form.TBEMLP_POLL_PROFILESBindingSource, profile)
                Assert.Equal(1, form.TBEMLP_POLL_PROCESSBindingSource.Count)
                Assert.Equal(1, form.TBEMLP_POLL_STEPSBindingSource.Count)
                Assert.Equal(1, form.TBEMLP_POLL_INDEXING_STEPSBindingSource.Count)
                Assert.Equal(CStr(account), form.ComboBox1.SelectedValue.ToString())
                Assert.Equal(CStr(account), form.ToolStripEmailAccountID.Text)
                form.XtraTabControl1.SelectedTabPageIndex = 1
                form.XtraTabControl1.SelectedTabPageIndex = 0
                Assert.Equal("Working Steps (1)", form.XtraTabPage2.Text)
                Assert.Equal("Indexing Steps (1)", form.XtraTabPage3.Text)
            End Using
        Finally
            Remove(profile, account)
        End Try
    End Sub

    <Fact>
    Public Sub ProfileProcessStepAndIndexingStep_AreAddedChangedDeletedAndSaved_WithChangedWho()
        Dim account = NewAccount("cfg2")
        Dim name = "test " & Guid.NewGuid().ToString("N")
        Dim user = Environment.UserName
        Try
            Using form = Open()
                ' Added level by level, each saved with its own button (ADDED_WHO from the new row, where
                ' frmMain sets it).
                form.BindingNavigatorAddNewItem.PerformClick()
                form.PROFILE_NAMETextBox.Text = name
                form.POLL_TYPEComboBox.Text = "IMAP"
                form.ComboBox1.SelectedValue = account
                form.ToolStripButton1.PerformClick()
                Pump(300)
                form.ToolStripButton2.PerformClick()
                form.PROCESS_NAMEComboBox.Text = "ProcessManager"
                form.STEP_NAMEComboBox.Text = "Download Mail"
                form.PATH_EMAIL_TEMPTextBox.Text = Path.GetTempPath()
                form.PATH_EMAIL_ERRORSTextBox.Text = Path.GetTempPath()
                form.ToolStripButton8.PerformClick()
                form.XtraTabControl1.SelectedTabPageIndex = 1
                form.ToolStripButton11.PerformClick()
                form.STEP_NAMETextBox.Text = "Invoices"
                form.KEYWORDS_BODYTextBox.Text = "Rechnung"
                form.ToolStripButton17.PerformClick()
                form.XtraTabControl1.SelectedTabPageIndex = 2
                form.ToolStripButton19.PerformClick()
                form.INDEXNAMEIndexStepsComboBox.Text = "Subject"
                form.INDEXVALUETextBox.Text = "Rechnung"
                form.ToolStripButton25.PerformClick()
                Pump(300)
                Const tree = "SELECT p.GUID, p.ADDED_WHO AS A1, c.ADDED_WHO AS A2, s.ADDED_WHO AS A3, p.EMAIL_CONF_ID, c.COPY_2_HDD, s.KEYWORDS_BODY, i.INDEXVALUE, " &
                    "p.CHANGED_WHO AS C1, c.CHANGED_WHO AS C2, s.CHANGED_WHO AS C3, i.CHANGED_WHO AS C4 FROM TBEMLP_POLL_PROFILES p JOIN TBEMLP_POLL_PROCESS c ON c.PROFILE_ID = p.GUID " &
                    "JOIN TBEMLP_POLL_STEPS s ON s.PROCESS_ID = c.GUID JOIN TBEMLP_POLL_INDEXING_STEPS i ON i.STEP_ID = s.GUID WHERE p.PROFILE_NAME = @p0"
                Dim row = Sql(tree, name).Rows(0)
                Assert.Equal({user, user, user, CStr(account), "True", "Rechnung", "Rechnung"},
                             {row("A1"), row("A2"), row("A3"), row("EMAIL_CONF_ID"), row("COPY_2_HDD"), row("KEYWORDS_BODY"), row("INDEXVALUE")}.Select(Function(v) CStr(v)))
                form.XtraTabControl1.SelectedTabPageIndex = 1
                form.XtraTabControl1.SelectedTabPageIndex = 0
                Assert.Equal({"Working Steps (1)", "Indexing Steps (1)"}, {form.XtraTabPage2.Text, form.XtraTabPage3.Text})

                ' Changed level by level: each save stamps CHANGED_WHO.
                form.PROFILE_NAMETextBox.Text = name & "!"
                form.ToolStripButton1.PerformClick()
                form.COMMENT_PROFILESTextBox.Text = "changed"
                form.ToolStripButton8.PerformClick()
                form.KEYWORDS_BODYTextBox.Text = "Rechnung;Invoice"
                form.ToolStripButton17.PerformClick()
                form.INDEXVALUETextBox.Text = "Invoice"
                form.ToolStripButton25.PerformClick()
                row = Sql(tree, name & "!").Rows(0)
                Assert.Equal({user, user, user, user, "Rechnung;Invoice", "Invoice"}, {row("C1"), row("C2"), row("C3"), row("C4"), row("KEYWORDS_BODY"), row("INDEXVALUE")}.Select(Function(v) CStr(v)))

                ' Deleted: the indexing step, then the profile with what hangs on it.
                form.XtraTabControl1.SelectedTabPageIndex = 2
                form.ToolStripButton20.PerformClick()
                form.ToolStripButton25.PerformClick()
                Assert.Equal(0, Sql("SELECT * FROM TBEMLP_POLL_INDEXING_STEPS i JOIN TBEMLP_POLL_STEPS s ON i.STEP_ID = s.GUID WHERE s.KEYWORDS_BODY = 'Rechnung;Invoice'").Rows.Count)
                form.BindingNavigatorDeleteItem.PerformClick()
                form.ToolStripButton1.PerformClick()
                Assert.Equal(0, Sql("SELECT * FROM TBEMLP_POLL_PROFILES WHERE GUID = @p0", row("GUID")).Rows.Count)
            End Using
        Finally
            Sql("DELETE FROM TBEMLP_POLL_PROFILES WHERE PROFILE_NAME LIKE @p0; DELETE FROM TBDD_EMAIL_ACCOUNT WHERE GUID = @p1", name & "%", account)
        End Try
    End Sub

End Class
