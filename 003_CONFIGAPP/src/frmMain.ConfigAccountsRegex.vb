' Event handlers for the main configuration form, which edit email-profiler settings in the
' database. Bound tables (config, email accounts, indexing steps) are saved through binding
' sources and table adapters, while single config fields go straight to the config row with GUID 1
' through SQL UPDATEs on _database. Selecting a tab on TabControl1 or XtraTabControl1 triggers the
' matching load or check routine. Account tests decrypt the stored password with _Encryption and
' hand it to _limilab for SMTP or IMAP, and two HTML-stripping regexes are loaded, tested in
' sequence and saved per function name. The _LoadInProgress flag keeps values set during loading
' from being written back.
Imports SelviRex.Modules.Logging
Imports SelviRex.EMLProfiler
Imports SelviRex.Modules.Messaging
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports System.IO

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Re-runs Check_IndexingSteps whenever the current row of the poll-steps binding source moves,
    ''' so the indexing-steps view follows the selected poll step.
    ''' </summary>
    Private Sub TBEMLP_POLL_STEPSBindingSource_PositionChanged(sender As Object, e As EventArgs) Handles TBEMLP_POLL_STEPSBindingSource.PositionChanged

        Check_IndexingSteps()

    End Sub

    Private Sub ToolStripButton25_Click(sender As Object, e As EventArgs) Handles ToolStripButton25.Click
        Try
            ' EndEdit commits the pending grid or field edit into the DataTable, so GetChanges can
            ' see it; with no added, modified or deleted rows GetChanges returns Nothing and
            ' nothing is stamped or written.
            TBEMLP_POLL_INDEXING_STEPSBindingSource.EndEdit()
            If Me.MyDataset.TBEMLP_POLL_INDEXING_STEPS.GetChanges() IsNot Nothing Then
                CHANGED_WHOIndexingStepsTextBox.Text = Environment.UserName
                ' The second EndEdit commits the user name just written to the CHANGED_WHO box, so
                ' that value reaches the row before Update sends it.
                TBEMLP_POLL_INDEXING_STEPSBindingSource.EndEdit()
                TBEMLP_POLL_INDEXING_STEPSTableAdapter.Update(Me.MyDataset.TBEMLP_POLL_INDEXING_STEPS)
            End If

        Catch ex As Exception
            MsgBox("Error in Save Indexing Steps: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub ToolStripButton26_Click(sender As Object, e As EventArgs) Handles ToolStripButton26.Click
        ' Discards unsaved edits in the indexing-steps view by reloading it from the database.
        Load_indexingSteps()
    End Sub


    Private Sub XtraTabControl1_TabIndexChanged(sender As Object, e As EventArgs) Handles XtraTabControl1.TabIndexChanged

    End Sub

    Private Sub XtraTabControl1_SelectedPageChanged(sender As Object, e As DevExpress.XtraTab.TabPageChangedEventArgs) Handles XtraTabControl1.SelectedPageChanged

        ' Page 0 re-checks the poll steps and, only when the USE_WM setting is on, loads index
        ' data; page 1 re-checks indexing steps; page 2 and any other page do nothing.
        Select Case XtraTabControl1.SelectedTabPageIndex
            Case 0
                Check_Steps()
                If My.Settings.USE_WM Then

                    Load_Indexdata()

                End If
            Case 1
                Check_IndexingSteps()
            Case 2

        End Select

    End Sub

    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' Loads index data once when the form is first shown, so page 0 is filled without the user
        ' switching tabs.
        If My.Settings.USE_WM Then

            Load_Indexdata()

        End If

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged

        ' The run-profiles button and the refresh label are reset on every tab change; only tab 0
        ' shows the button again, and tabs 3 and above just get the reset.
        tsbtnRunProfiles.Visible = False

        tslblRefresh.BackColor = Color.Transparent
        tslblRefresh.Text = ""
        Select Case TabControl1.SelectedIndex
            Case 0
                tsbtnRunProfiles.Visible = True
            Case 1
                Load_Config()
            Case 2
                Load_History()

            Case 4
                Try
                    ' Both function names are upper-cased on each side, so the match ignores the
                    ' case stored in FUNCTION_NAME.
                    Dim stb As String = "SELECT * FROM TBDD_FUNCTION_REGEX WHERE UPPER(FUNCTION_NAME) IN (UPPER('EMAIL_PROFILER - RemoveHTMLText'),UPPER('EMAIL_PROFILER - RemoveHTMLText1'))"
                    Dim dt As DataTable = _database.Return_Datatable(stb)
                    ' Sorted by name, RemoveHTMLText fills Regex1 and RemoveHTMLText1 fills Regex2. With
                    ' fewer than two matching rows, the second row throws and the Catch below reports it.
                    dt.DefaultView.Sort = "FUNCTION_NAME"
                    txtRegex1.Text = CStr(dt.DefaultView(0)("REGEX"))
                    txtRegex2.Text = CStr(dt.DefaultView(1)("REGEX"))

                    ' The wheat background marks the HTML input box once both regexes loaded
                    ' without error.
                    txthtmlEmail.BackColor = Color.Wheat
                Catch ex As Exception
                    MsgBox("Error in Load Regex: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
                End Try
        End Select

    End Sub

    Private Sub ACTIVECheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles ACTIVECheckBox.CheckedChanged
        Active_Color()
    End Sub
    ''' <summary>
    ''' Green means the account or profile is active, red means inactive; being Public lets it run
    ''' outside the CheckedChanged handler as well.
    ''' </summary>
    Public Sub Active_Color()
        If ACTIVECheckBox.Checked Then
            ACTIVECheckBox.BackColor = Color.LimeGreen
        Else
            ACTIVECheckBox.BackColor = Color.IndianRed
        End If
    End Sub

    Private Sub PROCESS_NAMEComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PROCESS_NAMEComboBox.SelectedIndexChanged
        ' SelectedIndex -1 occurs while the list is cleared or rebound, so there is no text to act
        ' on.
        If PROCESS_NAMEComboBox.SelectedIndex = -1 Then
            Exit Sub
        End If

        ' ProcessManager sets only the subject example and leaves the path label alone; the two
        ' attachment processes set only the label; any other process clears the example and
        ' restores the plain label.
        Select Case PROCESS_NAMEComboBox.Text
            Case "ProcessManager"
                txtSubjectExample.Text = "[ProcessManager][EA][DID#[%Dokument-ID]]"

            Case "Attachment Sniffer"
                lblDownloadPath.Text = "Download-Path Attachments:"

            Case "ZugFeRD-Parser"
                lblDownloadPath.Text = "Download-Path Attachments:"

            Case Else
                txtSubjectExample.Text = ""
                lblDownloadPath.Text = "Download-Path:"
        End Select

    End Sub

    Private Sub ToolStripButton34_Click(sender As Object, e As EventArgs) Handles ToolStripButton34.Click
        Load_History()
    End Sub

    Private Sub LOG_ERRORS_ONLYCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles LOG_ERRORS_ONLYCheckBox.CheckedChanged
        ' Skipped while _LoadInProgress is set, so assigning the stored value during loading is
        ' not written back as a change.
        If _LoadInProgress Then
            Exit Sub
        End If

        ' Debug logging is the inverse of the box: checked means errors only, so Debug becomes
        ' False.
        MyLogger.Debug = Not LOG_ERRORS_ONLYCheckBox.Checked
        My.Settings.Save()

        ' Concatenating the Boolean yields its text, so a checked box writes LOG_ERRORS_ONLY =
        ' 'True'; quotes in the user name are doubled, so O'Neil becomes 'O''Neil'.
        Dim str_Update As String = "UPDATE TBEMLP_CONFIG SET CHANGED_WHO = '" & Environment.UserName.Replace("'", "''") & "'," &
                                         "LOG_ERRORS_ONLY = '" & LOG_ERRORS_ONLYCheckBox.Checked & "' " &
                                         "WHERE GUID = 1"
        _database.Execute_non_Query(str_Update, False)

        ' Reloading the config afterwards shows the values the database now holds, including the
        ' new CHANGED_WHO.
        Load_Config()

    End Sub

    Public Sub Save_Config()
        Try
            TBEMLP_CONFIGBindingSource.EndEdit()
            ' Same commit-then-check sequence as the indexing steps: only a changed config row
            ' gets the user stamp and an Update.
            If Me.MyDataset.TBEMLP_CONFIG.GetChanges() IsNot Nothing Then
                CHANGED_WHOTextBox.Text = Environment.UserName
                TBEMLP_CONFIGBindingSource.EndEdit()
                TBEMLP_CONFIGTableAdapter.Update(Me.MyDataset.TBEMLP_CONFIG)
            End If

        Catch ex As System.Exception
            MsgBox("Error in Save_Config: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub Save_email_Profile()
        Try

            TBDD_EMAIL_ACCOUNTBindingSource.EndEdit()
            ' The status-bar time stamp appears only when there were changes and Update did not
            ' throw.
            If Me.MyDataset.TBDD_EMAIL_ACCOUNT.GetChanges() IsNot Nothing Then
                CHANGED_WHOTextBox1.Text = Environment.UserName
                TBDD_EMAIL_ACCOUNTBindingSource.EndEdit()
                TBDD_EMAIL_ACCOUNTTableAdapter.Update(Me.MyDataset.TBDD_EMAIL_ACCOUNT)

                ToolStripStatusLabel1.Text = String.Format("Email-Profil gespeichert [{0}]", Now.ToString)

            End If

        Catch ex As Exception
            MsgBox("Error in Save_EmailAccount: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub CHECK_INTERVALL_MINUTESNumericUpDown_ValueChanged(sender As Object, e As EventArgs) Handles CHECK_INTERVALL_MINUTESNumericUpDown.ValueChanged
        ' Guarded like the log checkbox, so loading the interval does not trigger an UPDATE.
        If _LoadInProgress Then
            Exit Sub
        End If


        ' The numeric value is appended unquoted, so a value of 15 gives CHECK_INTERVALL_MINUTES =
        ' 15 WHERE GUID = 1.
        Dim str_Update As String = "UPDATE TBEMLP_CONFIG SET CHANGED_WHO = '" & Environment.UserName.Replace("'", "''") & "'," &
                                         "CHECK_INTERVALL_MINUTES = " & CHECK_INTERVALL_MINUTESNumericUpDown.Value &
                                         " WHERE GUID = 1"
        _database.Execute_non_Query(str_Update, False)

        Load_Config()

    End Sub

    Private Sub STEP_NAMEComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles STEP_NAMEComboBox.SelectedIndexChanged
        ' The subject example and its label start hidden on every selection and are shown again
        ' only for Easy Approval.
        Label9.Visible = False
        txtSubjectExample.Visible = False

        Select Case STEP_NAMEComboBox.Text
            Case "Easy Approval"
                Label9.Visible = True
                txtSubjectExample.Visible = True
            Case "Download Mail"
                ' Checking COPY_2_HDD also fires its CheckedChanged handler, which enables the
                ' original-path box, so Download Mail steps always come with a path field to fill
                ' in.
                COPY_2_HDDCheckBox.Checked = True
            Case Else

        End Select

    End Sub

    Private Sub btnFBD_DonwloadPath_Click(sender As Object, e As EventArgs) Handles btnFBD_DonwloadPath.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            PATH_EMAIL_TEMPTextBox.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub
    Private Sub btnFBD_ErrorPath_Click(sender As Object, e As EventArgs) Handles btnFBD_ErrorPath.Click
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            PATH_EMAIL_ERRORSTextBox.Text = FolderBrowserDialog1.SelectedPath
        End If
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        ' The new password is encrypted into EMAIL_PW and then saved through Save_email_Profile;
        ' the confirmation box follows whether or not that save found changes.
        Dim encryptedPW As String = _Encryption.EncryptData(txtnewpasswort.Text)

        EMAIL_PWTextBox.Text = encryptedPW
        Save_email_Profile()
        MsgBox("Passwort was encrypted!")
    End Sub

    Private Sub btnsendtestmail_Click(sender As Object, e As EventArgs) Handles btnsendtestmail.Click
        ' An empty test address skips the whole test without a message.
        If txtTestmail.Text <> String.Empty Then
            My.Settings.Save()

            ' The stored password is kept encrypted and is decrypted here only to hand it to the
            ' SMTP call.
            Dim pw As String = _Encryption.DecryptData(EMAIL_PWTextBox.Text)

            Dim port As Integer
            ' A port such as 587 parses; text such as abc stops the test before any connection
            ' attempt.
            If Not Integer.TryParse(PORTTextBox.Text, port) Then
                MsgBox("The port must be a number.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            If _limilab.NewSMTPEmail(txtTestmail.Text, "Testmail", "This is the body (text will be replaced within profile)", EMAIL_FROMTextBox.Text, EMAIL_SMTPTextBox.Text, port, EMAIL_USERTextBox.Text, pw, AUTH_TYPEComboBox.Text, "frmMain-Test", "", "", True) = True Then
                MsgBox("Email was send successfully.", MsgBoxStyle.Information)
            Else
                MsgBox("Could not send the testmail. Please check the log.", MsgBoxStyle.Exclamation)
            End If
        End If
    End Sub


    Private Sub btntestImap_Click(sender As Object, e As EventArgs) Handles btntestImap.Click
        My.Settings.Save()

        Dim emailId As Integer
        If Not Integer.TryParse(EMAILIDTextBox.Text, emailId) Then
            Exit Sub
        End If

        ' The account is re-read from the database by GUID, so the IMAP test uses the saved
        ' values, not unsaved edits in the form.
        Dim stb As String = String.Format("SELECT * FROM TBDD_EMAIL_ACCOUNT WHERE GUID = {0}", emailId)
        Dim dt As DataTable = _database.Return_Datatable(stb)

        If Not IsNothing(dt) Then
            ' Only exactly one matching row is tested; zero rows or a Nothing table end the
            ' handler silently.
            If dt.Rows.Count = 1 Then


                Dim pw As String = _Encryption.DecryptData(CStr(dt.Rows(0)("EMAIL_PW")))

                ' The host comes from EMAIL_SMTP, paired with the incoming port PORT_IN, and the
                ' Inbox folder is opened.
                _limilab.InitIMAP(True, CStr(dt.Rows(0)("EMAIL_SMTP")), CInt(dt.Rows(0)("PORT_IN")), CStr(dt.Rows(0)("EMAIL_USER")), pw, CStr(dt.Rows(0)("AUTH_TYPE")), "Inbox")

                Dim mysuccess As Boolean = _limilab.IMAPTestLogin()

                If mysuccess = False Then

                    MsgBox("Access Imap NOT successfull", MsgBoxStyle.Critical)

                Else
                    MsgBox("IMAP-Test Successful!", MsgBoxStyle.Information)
                    ' Showing the check button only after a successful login ensures it works on
                    ' an IMAP session already set up by InitIMAP; changing the account ID hides it
                    ' again.
                    btnCheckIMAPObjects.Visible = True
                End If

            End If
        End If


    End Sub

    Private Sub btnCheckIMAPObjects_Click(sender As Object, e As EventArgs)
        Dim unseenIds As List(Of Long)

        unseenIds = _limilab.IMAPGetUnseenMessageIDs()

        ' A Nothing list means the unseen-ID query failed; an empty list is a valid result and
        ' reports zero objects.
        If IsNothing(unseenIds) Then
            MsgBox("Something went wrong! - Check Your log.", MsgBoxStyle.Critical)
        Else

            _limilab.CloseImap()
            MsgBox(String.Format("IMAP-Folder contained [{0}] unseen Objects!", unseenIds.Count), MsgBoxStyle.Information)

        End If
    End Sub

    Private Sub btnTestRegEx_Click(sender As Object, e As EventArgs) Handles btnTestRegEx.Click
        txtResultRegEx.Text = ""


        Try
            My.Settings.Save()

            txtResultRegEx.BackColor = Color.WhiteSmoke

            ' Regex2 runs on the output of Regex1, so the second pattern sees text already
            ' stripped by the first; an invalid pattern throws and is shown by the Catch.
            Dim myRegex As New Regex(txtRegex1.Text, RegexOptions.IgnoreCase)


            Dim myMatch As Match = myRegex.Match(txthtmlEmail.Text)
            Dim ResultHTML As String = txthtmlEmail.Text

            ' Matching walks the text as it was before any removal, while Replace removes every
            ' occurrence of the matched text; for a<b>c<b> with pattern <b>, the first match
            ' removes both tags and the second match removes nothing.
            While myMatch.Success
                ResultHTML = ResultHTML.Replace(myMatch.Value, "")
                myMatch = myMatch.NextMatch()
            End While

            Logger.Info(String.Format("Cleared bodytext after Regex1 is: {0}", ResultHTML))

            Dim myRegex1 As New Regex(txtRegex2.Text, RegexOptions.IgnoreCase)

            Dim myMatch1 As Match = myRegex1.Match(ResultHTML)

            While myMatch1.Success
                ResultHTML = ResultHTML.Replace(myMatch1.Value, "")
                myMatch1 = myMatch1.NextMatch()
            End While

            Logger.Info(String.Format("Cleared bodytext after Regex2 is: {0}", ResultHTML))

            txtResultRegEx.Text = ResultHTML
            txtResultRegEx.BackColor = Color.Yellow
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)


        End Try

    End Sub

    Private Sub btnsaveRegex_Click_1(sender As Object, e As EventArgs) Handles btnsaveRegex.Click
        tslblRefresh.BackColor = Color.Transparent
        ' Quotes in the pattern are doubled for the SQL literal, so a'b is stored as 'a''b';
        ' Regex1 always goes to the RemoveHTMLText row.
        Dim str_Update As String = "UPDATE TBDD_FUNCTION_REGEX SET REGEX = '" & txtRegex1.Text.Replace("'", "''") & "' WHERE UPPER(FUNCTION_NAME) = UPPER('EMAIL_PROFILER - RemoveHTMLText')"
        If _database.Execute_non_Query(str_Update, False) = True Then
            ' The label turns yellow only on success; on failure it stays transparent and points
            ' to the log.
            tslblRefresh.Text = "Regex1 saved - " & Now.ToString
            tslblRefresh.BackColor = Color.Yellow
        Else
            tslblRefresh.Text = "Regex1 NOT saved - Check Your log: " & Now.ToString
            tslblRefresh.BackColor = Color.Transparent
        End If

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        tslblRefresh.BackColor = Color.Transparent
        ' Regex2 always goes to the RemoveHTMLText1 row, mirroring the Regex1 save and the pairing
        ' used when the tab loads.
        Dim str_Update As String = "UPDATE TBDD_FUNCTION_REGEX SET REGEX = '" & txtRegex2.Text.Replace("'", "''") & "' WHERE UPPER(FUNCTION_NAME) = UPPER('EMAIL_PROFILER - RemoveHTMLText1')"
        If _database.Execute_non_Query(str_Update, False) = True Then
            tslblRefresh.Text = "Regex2 saved - " & Now.ToString
            tslblRefresh.BackColor = Color.Yellow
        Else
            tslblRefresh.Text = "Regex2 NOT saved - Check Your log: " & Now.ToString
            tslblRefresh.BackColor = Color.Transparent
        End If
    End Sub

    Private Sub COPY_2_HDDCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles COPY_2_HDDCheckBox.CheckedChanged
        ' The original-path box is editable only while copying to disk is enabled.
        If COPY_2_HDDCheckBox.Checked Then
            PATH_ORIGINALTextBox.Enabled = True
        Else
            PATH_ORIGINALTextBox.Enabled = False
        End If
    End Sub

    Private Sub frmMain_ImeModeChanged(sender As Object, e As EventArgs) Handles Me.ImeModeChanged

    End Sub
    Private Sub COMMENTTextBox_Leave(sender As Object, e As EventArgs) Handles COMMENTTextBox.Leave
        Try
            ' With no dot in the comment, IndexOf returns -1 and Substring throws, which the empty
            ' Catch ignores, leaving TextBox1 as it was; for report.pdf it gets .pdf, dot
            ' included.
            Dim DotPosition As Integer = COMMENTTextBox.Text.IndexOf(".")

            TextBox1.Text = COMMENTTextBox.Text.Substring(DotPosition, COMMENTTextBox.Text.Length - DotPosition)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EMAILIDTextBox_TextChanged(sender As Object, e As EventArgs) Handles EMAILIDTextBox.TextChanged


        ' A numeric ID such as 12 appears in the toolbar label; anything else, including an empty
        ' box, shows the prompt instead.
        If IsNumeric(EMAILIDTextBox.Text) Then
            ToolStripEmailAccountID.Text = EMAILIDTextBox.Text
        Else
            ToolStripEmailAccountID.Text = "Choose Email-Config"
        End If

        ' Any ID change hides the IMAP check button, so it cannot run against an account other
        ' than the one just tested.
        btnCheckIMAPObjects.Visible = False

    End Sub

    Private Sub AUTH_TYPEComboBox_SelectedIndexChanged(sender As Object, e As EventArgs)
        If AUTH_TYPEComboBox.SelectedIndex = -1 Then
            Exit Sub
        End If

        ' Index 0 disables the incoming-port box and index 1 enables it; any other index leaves it
        ' as it was.
        Select Case AUTH_TYPEComboBox.SelectedIndex
            Case 0
                PORT_INTextBox.Enabled = False
            Case 1
                PORT_INTextBox.Enabled = True
        End Select
    End Sub

    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        Try
            If ComboBox1.SelectedIndex = -1 Then
                Exit Sub
            End If
            ' Any error converting SelectedValue is ignored and the label keeps its previous text.
            ToolStripEmailAccountID.Text = CStr(ComboBox1.SelectedValue)

        Catch ex As Exception

        End Try

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the component
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
