' Sets up the main configuration form and its data. On load, the form creates the logger, resolves
' the SQL Server connection string in InitDatabase, gives that string to every table adapter and
' fills the typed dataset; when USE_WM is set, it also lists object types. Connection handlers
' list the databases on a server, test a connection and store it in the application settings. Two
' toolbar buttons start a BackgroundWorker that runs clsWorker over the configured profiles or
' over local .eml files; _RunwithLocalemail and _Worklist are set on the UI thread before the run
' starts. The other handlers save edited rows, stamp the Windows user into ADDED_WHO and
' CHANGED_WHO, and put row counts on tab captions.
Imports System.ComponentModel
Imports SelviRex.EMLProfiler
Imports SelviRex.Modules.Logging
Imports SelviRex.Modules.Messaging
Imports NLog
Imports System.IO
Imports System.Data.SqlClient


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' _LoadInProgress starts as True and stays True until Load_Config finishes a fill.
    ''' _RunwithLocalemail starts as False, so a run launched without picking files processes
    ''' profiles.
    ''' </summary>
    Public Sub New()
        _LoadInProgress = True
        _RunwithLocalemail = False

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The order of steps matters. The logger must exist before InitDatabase, because InitDatabase
    ''' writes to Logger. InitDatabase sets _SQLServerConString, which clsEmailIMAP and
    ''' Set_ConnectionStrings then use. The return value of InitDatabase is not checked, so the load
    ''' goes on even when the connection failed.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Logs go to a "Log" folder beside the executable. The last argument is passed as 90.
            MyLogger = New LogConfig(LogConfig.PathType.CustomPath,
                                     Path.Combine(My.Application.Info.DirectoryPath, "Log"),
                                     Nothing,
                                     My.Application.Info.CompanyName,
                                     My.Application.Info.ProductName, 90)

            _limilab = New Limilab(MyLogger)
            ' Logger is the instance that the other methods here write to. The DEBUG line just
            ' below it needs Logger to be set already.
            Logger = MyLogger.GetLogger()

            If My.Settings.DEBUG Then Logger.Info("!! DEBUG is ACTIVE !!")
            MyLogger.Debug = My.Settings.DEBUG

            InitDatabase()

            ToolStripProgressBar1.Visible = False
            Logger.Debug($"AppConfig is located at: [{AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}]")

            If My.Settings.USE_WM Then
                _windream = New SelviRex.EMLProfiler.clsWindream_allgemein(MyLogger)
            End If

            ' The IMAP helper gets the connection string only after InitDatabase has possibly
            ' rewritten it. If no string is configured, it receives whatever _SQLServerConString
            ' held before.
            _emailIMAP = New clsEmailIMAP(MyLogger, _SQLServerConString)


        Catch ex As Exception
            ' An exception here only shows a message. Set_ConnectionStrings and the data loading
            ' below still run.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error in FormLoad")
        End Try


        ' Data is loaded and tab captions are refreshed only when every adapter accepted the
        ' connection string. Check_Steps then shows the step count for the first process row.
        If Set_ConnectionStrings() Then
            Load_AllData()
            Check_Steps()
            Active_Color()
        End If
        If My.Settings.USE_WM Then ObjektTypenEintragen()

        ' _Encryption is created last. BtnConnect_Click_1 uses it after a connection has been
        ' saved.
        _Encryption = New clsEncryption("ENCRYPTION_KEY_PLACEHOLDER", MyLogger)

    End Sub

    ''' <summary>
    ''' Points all seven table adapters at _SQLServerConString. The history and config adapters are
    ''' included even though Load_AllData does not fill them, so that Load_History and Load_Config
    ''' read the same database. Returns False after showing a message if any assignment throws.
    ''' </summary>
    Private Function Set_ConnectionStrings()
        Try

            TBEMLP_POLL_PROFILESTableAdapter.Connection.ConnectionString = _SQLServerConString
            TBEMLP_POLL_PROCESSTableAdapter.Connection.ConnectionString = _SQLServerConString
            TBEMLP_POLL_STEPSTableAdapter.Connection.ConnectionString = _SQLServerConString
            TBEMLP_POLL_INDEXING_STEPSTableAdapter.Connection.ConnectionString = _SQLServerConString
            TBDD_EMAIL_ACCOUNTTableAdapter.Connection.ConnectionString = _SQLServerConString
            TBEMLP_HISTORYTableAdapter.Connection.ConnectionString = _SQLServerConString
            TBEMLP_CONFIGTableAdapter.Connection.ConnectionString = _SQLServerConString


            Return True
        Catch ex As Exception
            MsgBox("Unexpected Error in Set ConnectionStrings: " & ex.Message, MsgBoxStyle.Critical)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills accounts, profiles, processes, steps and indexing steps, in that order. History and
    ''' config are loaded separately. One failing fill skips every fill after it, because they all
    ''' share a single Try.
    ''' </summary>
    Public Sub Load_AllData()
        Try
            Me.TBDD_EMAIL_ACCOUNTTableAdapter.Fill(Me.MyDataset.TBDD_EMAIL_ACCOUNT)
            Me.TBEMLP_POLL_PROFILESTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_PROFILES)
            Me.TBEMLP_POLL_PROCESSTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_PROCESS)
            Me.TBEMLP_POLL_STEPSTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_STEPS)
            Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_INDEXING_STEPS)

        Catch ex As Exception
            MsgBox("Unexpected Error in Load_AllData: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Sub Load_Profiles()
        Try
            Me.TBEMLP_POLL_PROFILESTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_PROFILES)
        Catch ex As Exception
            MsgBox("Unexpected Error in Load_Profiles: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Sub Load_Processes()
        Try
            Me.TBEMLP_POLL_PROCESSTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_PROCESS)
        Catch ex As Exception
            MsgBox("Unexpected Error in Load_Processes: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Sub Load_Steps()
        Try
            Me.TBEMLP_POLL_STEPSTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_STEPS)
        Catch ex As Exception
            MsgBox("Unexpected Error in Load_Steps: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Sub Load_History()
        Try
            Me.TBEMLP_HISTORYTableAdapter.Fill(Me.MyDataset.TBEMLP_HISTORY)
        Catch ex As Exception
            MsgBox("Error in Load History: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Sub Load_indexingSteps()
        Try
            Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter.Fill(Me.MyDataset.TBEMLP_POLL_INDEXING_STEPS)

        Catch ex As Exception
            MsgBox("Unexpected Error in Load_indexingSteps: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The flag is True only while the config fill runs. It is reset to False after the Try, so it
    ''' is cleared even when the fill fails.
    ''' </summary>
    Sub Load_Config()
        Try
            _LoadInProgress = True
            Me.TBEMLP_CONFIGTableAdapter.Fill(Me.MyDataset.TBEMLP_CONFIG)

        Catch ex As Exception
            MsgBox("Unexpected Error in Load_Config: " & ex.Message, MsgBoxStyle.Critical)
        End Try
        _LoadInProgress = False
    End Sub

    ''' <summary>
    ''' Does nothing when _windream was never created, either because USE_WM is off or because the
    ''' load failed before that point. Clearing the list first means repeated calls do not duplicate
    ''' entries.
    ''' </summary>
    Private Sub ObjektTypenEintragen()
        Try
            If IsNothing(_windream) Then Exit Sub
            WM_OBJEKTTYPEComboBox.Items.Clear()
            Dim types() As String = _windream.GetObjecttypesAsStrings
            For Each value As String In types
                WM_OBJEKTTYPEComboBox.Items.Add(value)
            Next
        Catch ex As Exception
            MsgBox("Unexpected error in ObjektTypenEintragen", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Success starts as False. With an empty MyConnectionString, the user first sees the "no
    ''' connection" notice, tab 1 is selected and the status turns red. The "Error in init database"
    ''' message then follows, and the function returns False. It returns True only when
    ''' clsDatabase.Init reports success.
    ''' </summary>
    Function InitDatabase()
        Dim Success As Boolean
        Try
            tslblstatus.BackColor = Color.Transparent

            If My.Settings.MyConnectionString <> String.Empty Then
                _SQLServerConString = My.Settings.MyConnectionString
                ' Replace changes every occurrence of the name. The corrected _SQLServerConString
                ' goes to the table adapters, clsEmailIMAP and clsDatabase alike.
                If _SQLServerConString.Contains("LOGIT_DMS") Then
                    _SQLServerConString = _SQLServerConString.Replace("LOGIT_DMS", "DD_ECM")
                    Logger.Debug("Replaced wrong Database in ConString ... ")
                End If
                Logger.Debug($"SQL-Server ConnString is [{_SQLServerConString}]")

                _database = New clsDatabase(MyLogger, _SQLServerConString)
                Success = _database.Init(_SQLServerConString)
            Else
                MsgBox("No Databaseconnection configured. (First Start or Appdata not accessible)" & vbNewLine &
                       "Basic-Config will be loaded.", MsgBoxStyle.Information)
                TabControl1.SelectedIndex = 1
                tslblstatus.Text = "Please add a connection!"
                tslblstatus.BackColor = Color.Red
            End If

            If Success = False Then
                MsgBox("Error in init database. (Connection failed) More information in the logfile.", MsgBoxStyle.Critical)
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error in Init Database:")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Lists the databases on the server typed into txtServer. With chkbxUserAut checked, Windows
    ''' authentication is used and the builder's user and password are ignored. Otherwise the
    ''' builder supplies SQL login values. No database is named in either string, so the server's
    ''' default database serves the query.
    ''' </summary>
    Private Sub cmbDatenbank_Click(sender As Object, e As EventArgs) Handles cmbDatenbank.Click
        Try
            Me.Cursor = Cursors.WaitCursor
            Dim Sb As New SqlConnectionStringBuilder
            Sb.DataSource = txtServer.Text
            Sb.IntegratedSecurity = False
            Sb.UserID = txtUser.Text
            Sb.Password = txtPasswort.Text

            Dim Connection As String
            If chkbxUserAut.Checked Then
                Connection = "Data Source=" + txtServer.Text + ";Trusted_Connection=True;"
            Else
                Connection = Sb.ConnectionString
            End If

            Dim MainConnection As New SqlConnection(Connection)
            MainConnection.Open()
            MyConnectionString = Connection
            My.Settings.Save()
            ' sp_databases is the SQL Server system procedure that returns one row per database,
            ' including a Database_Name column. Those names fill the combo box, which is then
            ' dropped open for the user to pick one.
            Dim MainCommand As New SqlCommand("sp_databases", MainConnection)
            MainCommand.CommandType = CommandType.StoredProcedure
            Dim reader As SqlDataReader = MainCommand.ExecuteReader
            If reader.HasRows Then
                cmbDatenbank.Items.Clear()
                While reader.Read
                    cmbDatenbank.Items.Add(reader("Database_Name"))
                End While
                cmbDatenbank.DroppedDown = True
            Else
                MsgBox("The standard-databases could not be retrieved. The default database will be set!" & vbNewLine &
                       "Check rights in sql-server for user: " & txtUser.Text, MsgBoxStyle.Exclamation)
                ' When the login can see no databases, the combo falls back to the name DD_ECM so
                ' that the connect step still has a catalog.
                cmbDatenbank.Text = "DD_ECM"
            End If
            MainConnection.Close()
        Catch ex As Exception
            ' The error text is matched by fragments in lower case. A message in either the
            ' English or the German wording therefore also sets the DD_ECM fallback.
            If ex.Message.ToLower.Contains("he standard-databases") Or ex.Message.ToLower.Contains("ie standard-datenbanken") Then cmbDatenbank.Text = "DD_ECM"

            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error in Load Databases:")
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds a connection string from the server, the chosen database and the credentials, tagged
    ''' with Application Name EMLProfiler_Client, and opens it as a test. Only if the user answers
    ''' Yes is the string stored in My.Settings.MyConnectionString and passed to clsDatabase.Init.
    ''' If the Open fails, the catch resets the cursor and nothing is stored.
    ''' </summary>
    Private Sub BtnConnect_Click_1(sender As Object, e As EventArgs) Handles BtnConnect.Click
        Try
            Dim Connection As String
            If chkbxUserAut.Checked Then
                Connection = "Server=" + txtServer.Text + ";Database=" + cmbDatenbank.Text + ";Trusted_Connection=True;Application Name=EMLProfiler_Client"
            Else
                Connection = New SqlConnectionStringBuilder With {.DataSource = txtServer.Text, .InitialCatalog = cmbDatenbank.Text, .UserID = txtUser.Text, .Password = txtPasswort.Text, .ApplicationName = "EMLProfiler_Client"}.ConnectionString
            End If

            Dim MainConnection As New SqlConnection(Connection)
            Me.Cursor = Cursors.WaitCursor
            MainConnection.Open()
            Me.Cursor = Cursors.Default

            Dim AUSWAHL As MsgBoxResult
            Dim NachrichtStr As String
            NachrichtStr = "Die Verbindung wurde erfolgreich aufgebaut!" & vbNewLine &
                     "Möchten Sie diese Verbindung nun in der Anwendung speichern?"
            AUSWAHL = MessageBox.Show(NachrichtStr, "Database-Connection",
                                          MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If AUSWAHL = MsgBoxResult.Yes Then
                MyConnectionString = Connection
                My.Settings.MyConnectionString = MyConnectionString

                ' _database is null when InitDatabase found no stored string at startup, so it is
                ' created here before Init is called.
                If _database Is Nothing Then _database = New clsDatabase(MyLogger, MyConnectionString)
                _database.Init(MyConnectionString)
                My.Settings.Save()


                If Not chkbxUserAut.Checked Then
                    Dim Encrstring As String = _Encryption.EncryptData(txtPasswort.Text)
                    Connection = "Server=" + txtServer.Text + ";Database=" + cmbDatenbank.Text + ";User Id=" + txtUser.Text + ";Password=" + Encrstring + ";"
                End If
                Dim Sb As New SqlConnectionStringBuilder
                Sb.ConnectionString = MyConnectionString
                Dim ClearString As String = MainConnection.ConnectionString
                'Replace Password with XXXXX
                If Not chkbxUserAut.Checked Then
                    ClearString = ClearString.Replace(Sb.Password, "XXXXX")
                End If

            End If
            MainConnection.Close()
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MsgBox("Error in Connectionbuild: " & vbNewLine & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

#Region "Manual Run"


    ''' <summary>
    ''' This runs on the worker thread. In profile mode, one clsWorker processes all profiles for
    ''' the account ID shown in the toolbar. In local-mail mode, each file in _Worklist gets its own
    ''' clsWorker with the file path as the last argument. For example, three selected .eml files
    ''' create three workers, each started with Start_WorkingProfiles(True).
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        If _RunwithLocalemail = False Then
            ' Debug logging is forced on for a profile run, whatever the DEBUG setting says.
            Me.MyLogger.Debug = True
            Dim mWorker As New clsWorker(MyLogger, _SQLServerConString, Me.GUIDTextBox.Text, My.Settings.FB_DATASOURCE, My.Settings.FB_DATABASE, My.Settings.FB_USER, My.Settings.FB_PW, My.Settings.USE_WM,
                                         ToolStripEmailAccountID.Text, "EmailProfilerTestClient", "")
            mWorker.Start_WorkingProfiles(False)
        Else
            For Each filename As String In _Worklist
                Logger.Info($"## Manual working on file {filename} ... ")
                Dim mWorker As New clsWorker(MyLogger, _SQLServerConString, Me.GUIDTextBox.Text, My.Settings.FB_DATASOURCE, My.Settings.FB_DATABASE, My.Settings.FB_USER, My.Settings.FB_PW, My.Settings.USE_WM,
                                             ToolStripEmailAccountID.Text, "EmailProfilerTestClient", filename)
                mWorker.Start_WorkingProfiles(True)
            Next
        End If


        'deleting Tempfiles
        Try
            ' If a file in ClassCurrent.TEMP_FILES cannot be deleted, the outer Catch ends the
            ' whole cleanup silently, and the EMLP_*.eml sweep below is skipped.
            For Each filename As String In ClassCurrent.TEMP_FILES
                System.IO.File.Delete(filename)
            Next
            'delete the mails that the workers left in the temp path
            Dim di As New IO.DirectoryInfo(IO.Path.GetTempPath())
            Dim aryFi As IO.FileInfo() = di.GetFiles("EMLP_*.eml")
            Dim fi As IO.FileInfo
            ' Each temp mail has its own Try, so one locked file does not stop the rest from being
            ' deleted. The failure is logged only in debug mode.
            For Each fi In aryFi
                Try
                    fi.Delete()
                Catch ex As Exception
                    If MyLogger.Debug Then Logger.Warn($"Could not delete the tempfile: {ex.Message}")
                End Try
            Next fi
        Catch Ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This runs on the UI thread after DoWork ends. An exception thrown inside DoWork arrives here
    ''' as e.Error and is shown to the user. The buttons disabled at start are enabled again in
    ''' every case.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf e.Cancelled Then
            MessageBox.Show("Task cancelled!")
        Else
            MessageBox.Show("Manual Run completed!")
        End If
        Me.tsbtnRunProfiles.Enabled = True
        Me.tsbtnRunLocalMail.Enabled = True
        ToolStripProgressBar1.Visible = False
    End Sub

    ''' <summary>
    ''' An account must be chosen first. An empty or non-numeric ToolStripEmailAccountID, for
    ''' example "", stops the run before the worker starts. Setting _RunwithLocalemail to False here
    ''' makes sure that an earlier local-mail run does not change this run's mode.
    ''' </summary>
    Private Sub tsbtnRunProfiles_Click(sender As Object, e As EventArgs) Handles tsbtnRunProfiles.Click
        If Not IsNumeric(ToolStripEmailAccountID.Text) Then
            MsgBox("Choose an email-Profile before running processes!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        _RunwithLocalemail = False

        ' A BackgroundWorker that is still busy throws if it is started again. While a run is
        ' active, this click does nothing.
        If Me.BackgroundWorker1.IsBusy <> True Then
            ' Um UI-Verschlechterung zu vermeiden, sollte die Schaltfläche zur Durchführung der Arbeiten 
            ' deaktiviert werden. Der Benutzer kann dadurch nicht erneut versuchen, eine Aufgabe abzuschließen.
            Me.tsbtnRunProfiles.Enabled = False
            Me.tsbtnRunLocalMail.Enabled = False
            ToolStripProgressBar1.Visible = True

            ' Starte die asynchrone Ausführung
            BackgroundWorker1.RunWorkerAsync()

        End If
    End Sub

    ''' <summary>
    ''' The same account check applies as for profile runs. _Worklist and the mode flag are set only
    ''' after the dialog returns OK, so cancelling the dialog leaves both as they were.
    ''' </summary>
    Private Sub tsbtnRunLocalMail_Click(sender As Object, e As EventArgs) Handles tsbtnRunLocalMail.Click
        If Not IsNumeric(ToolStripEmailAccountID.Text) Then
            MsgBox("Choose an email-Profile before running processes!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If Me.BackgroundWorker1.IsBusy <> True Then
            Dim openFileDialog1 As New OpenFileDialog()
            openFileDialog1.Filter = "Emails (*.eml)|*.eml|All files (*.*)|*.*"
            ' FilterIndex is 1-based, so 2 preselects "All files (*.*)" rather than the .eml
            ' filter.
            openFileDialog1.FilterIndex = 2
            openFileDialog1.RestoreDirectory = True
            openFileDialog1.Multiselect = True

            If openFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Dim files As New List(Of String)
                For Each filename As String In openFileDialog1.FileNames
                    files.Add(filename)
                Next
                _Worklist = files
                _RunwithLocalemail = True

                ' Um UI-Verschlechterung zu vermeiden, sollte die Schaltfläche zur Durchführung der Arbeiten 
                ' deaktiviert werden. Der Benutzer kann dadurch nicht erneut versuchen, eine Aufgabe abzuschließen.
                Me.tsbtnRunLocalMail.Enabled = False
                Me.tsbtnRunProfiles.Enabled = False
                ToolStripProgressBar1.Visible = True

                ' Starte die asynchrone Ausführung
                BackgroundWorker1.RunWorkerAsync()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps the reported percentage straight onto the toolbar progress bar. The bar is shown at run
    ''' start and hidden in RunWorkerCompleted.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged

        Me.ToolStripProgressBar1.Value = e.ProgressPercentage

    End Sub


#End Region


    Private Sub btnShowLogpath_Click(sender As Object, e As EventArgs) Handles btnShowLogpath.Click
        ' The log directory opens in the shell's default handler for folders; Mono starts none for
        ' a folder, so there xdg-open is called by name.
        If Environment.OSVersion.Platform = PlatformID.Unix Then Process.Start("xdg-open", MyLogger.LogDirectory) Else Process.Start(MyLogger.LogDirectory)
    End Sub

    ''' <summary>
    ''' Validate and EndEdit push pending edits into the dataset before UpdateAll writes every
    ''' changed table through the TableAdapterManager.
    ''' </summary>
    Private Sub TBEMLP_POLL_PROFILESBindingNavigatorSaveItem_Click(sender As Object, e As EventArgs)

        Me.Validate()
        Me.TBEMLP_POLL_PROFILESBindingSource.EndEdit()
        Me.TableAdapterManager.UpdateAll(Me.MyDataset)

    End Sub


    Private Sub ToolStripButton9_Click(sender As Object, e As EventArgs) Handles ToolStripButton9.Click
        Load_AllData()
    End Sub

    Private Sub ToolStripButton10_Click(sender As Object, e As EventArgs) Handles ToolStripButton10.Click
        Load_Processes()
    End Sub

    ''' <summary>
    ''' The first EndEdit commits pending edits so that GetChanges can see them. When nothing
    ''' changed, nothing is written and CHANGED_WHO is left as it is. When something changed, the
    ''' user name goes into the bound text box, and the second EndEdit pushes it into the row before
    ''' Update saves it.
    ''' </summary>
    Private Sub ToolStripButton8_Click(sender As Object, e As EventArgs) Handles ToolStripButton8.Click
        Try
            Me.TBEMLP_POLL_PROCESSBindingSource.EndEdit()
            If Not Me.MyDataset.TBEMLP_POLL_PROCESS.GetChanges Is Nothing Then
                Me.CHANGED_WHOProcessTextBox.Text = Environment.UserName
                Me.TBEMLP_POLL_PROCESSBindingSource.EndEdit()
                Me.TBEMLP_POLL_PROCESSTableAdapter.Update(Me.MyDataset.TBEMLP_POLL_PROCESS)
            End If
        Catch ex As Exception
            MsgBox("Error in Save Process: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    Private Sub WM_OBJEKTTYPEComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WM_OBJEKTTYPEComboBox.SelectedIndexChanged
        If My.Settings.USE_WM Then Load_Indexdata()
    End Sub

    ''' <summary>
    ''' The three combos get the same index list for the selected object type. Each starts with an
    ''' empty entry, so a field can be set back to no index. An empty type name leaves the current
    ''' lists unchanged.
    ''' </summary>
    Sub Load_Indexdata()
        Try

            If IsNothing(WM_OBJEKTTYPEComboBox.Text) Then Exit Sub
            If WM_OBJEKTTYPEComboBox.Text = String.Empty Then Exit Sub
            WM_VECTOR_LOGComboBox.Items.Clear()
            WM_IDX_BODY_TEXTComboBox.Items.Clear()
            INDEXNAMEIndexStepsComboBox.Items.Clear()

            WM_VECTOR_LOGComboBox.Items.Add("")
            WM_IDX_BODY_TEXTComboBox.Items.Add("")
            INDEXNAMEIndexStepsComboBox.Items.Add("")

            Dim indexes() As String = _windream.GetIndicesByObjecttype(WM_OBJEKTTYPEComboBox.Text)
            If Not indexes Is Nothing Then
                For Each Index As String In indexes
                    WM_VECTOR_LOGComboBox.Items.Add(Index)
                    WM_IDX_BODY_TEXTComboBox.Items.Add(Index)
                    INDEXNAMEIndexStepsComboBox.Items.Add(Index)
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error in load_WDIndices: ")
        End Try

    End Sub

    Private Sub ToolStripButton18_Click(sender As Object, e As EventArgs) Handles ToolStripButton18.Click
        Load_Steps()
    End Sub

    ''' <summary>
    ''' GroupBox2 is usable only while WM_IMPORTCheckBox is checked.
    ''' </summary>
    Private Sub WM_IMPORTCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles WM_IMPORTCheckBox.CheckedChanged
        If WM_IMPORTCheckBox.Checked Then
            GroupBox2.Enabled = True
        Else
            GroupBox2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The column default is set before the BindingSource creates the row, so each new profile row
    ''' starts with the current Windows user in ADDED_WHO. The three handlers below do the same for
    ''' processes, steps and email accounts.
    ''' </summary>
    Private Sub TBEMLP_POLL_PROFILESBindingSource_AddingNew(sender As Object, e As AddingNewEventArgs) Handles TBEMLP_POLL_PROFILESBindingSource.AddingNew
        Me.MyDataset.TBEMLP_POLL_PROFILES.ADDED_WHOColumn.DefaultValue = Environment.UserName
    End Sub


    Private Sub TBEMLP_POLL_PROCESSBindingSource_AddingNew(sender As Object, e As AddingNewEventArgs) Handles TBEMLP_POLL_PROCESSBindingSource.AddingNew
        Me.MyDataset.TBEMLP_POLL_PROCESS.ADDED_WHOColumn.DefaultValue = Environment.UserName
    End Sub

    Private Sub TBEMLP_POLL_STEPSBindingSource_AddingNew(sender As Object, e As AddingNewEventArgs) Handles TBEMLP_POLL_STEPSBindingSource.AddingNew
        Me.MyDataset.TBEMLP_POLL_STEPS.ADDED_WHOColumn.DefaultValue = Environment.UserName
    End Sub

    Private Sub TBDD_EMAIL_ACCOUNTBindingSource_AddingNew(sender As Object, e As AddingNewEventArgs) Handles TBDD_EMAIL_ACCOUNTBindingSource.AddingNew
        Me.MyDataset.TBDD_EMAIL_ACCOUNT.ADDED_WHOColumn.DefaultValue = Environment.UserName
    End Sub

    Private Sub TBEMLP_POLL_PROCESSBindingSource_PositionChanged(sender As Object, e As EventArgs) Handles TBEMLP_POLL_PROCESSBindingSource.PositionChanged
        Check_Steps()
    End Sub
    ''' <summary>
    ''' Updates the working-steps caption only when the current process row has a numeric GUID. The
    ''' count is whatever TBEMLP_POLL_STEPSBindingSource exposes at that moment; with 4 rows, the
    ''' caption reads "Working Steps (4)".
    ''' </summary>
    Sub Check_Steps()

        If IsNumeric(Me.GUIDProcessTextBox.Text) Then
            Dim StepsCount As Integer = Me.TBEMLP_POLL_STEPSBindingSource.Count
            XtraTabPage2.Text = $"Working Steps ({StepsCount})"
        End If
    End Sub
    ''' <summary>
    ''' Uses the same pattern for indexing steps, keyed on a numeric GUIDPollStepsTextBox and shown
    ''' on XtraTabPage3.
    ''' </summary>
    Sub Check_IndexingSteps()

        If IsNumeric(Me.GUIDPollStepsTextBox.Text) Then
            Dim IndexingStepsCount As Integer = Me.TBEMLP_POLL_INDEXING_STEPSBindingSource.Count
            XtraTabPage3.Text = $"Indexing Steps ({IndexingStepsCount})"
        End If
    End Sub

    Private Sub ToolStripButton27_Click(sender As Object, e As EventArgs) Handles ToolStripButton27.Click
        Save_email_Profile()

    End Sub

    ''' <summary>
    ''' Saves profiles in the same way as the process save. The second EndEdit is what moves the
    ''' CHANGED_WHO stamp from the text box into the row before Update.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        Try

            Me.TBEMLP_POLL_PROFILESBindingSource.EndEdit()

            If Not Me.MyDataset.TBEMLP_POLL_PROFILES.GetChanges Is Nothing Then
                Me.CHANGED_WHOProfilesTextBox.Text = Environment.UserName
                Me.TBEMLP_POLL_PROFILESBindingSource.EndEdit()
                Me.TBEMLP_POLL_PROFILESTableAdapter.Update(Me.MyDataset.TBEMLP_POLL_PROFILES)
            End If

        Catch ex As Exception
            MsgBox("Error in Save Process: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Saves steps with the same EndEdit, GetChanges, stamp, EndEdit, Update sequence. When the
    ''' steps table has no changes, nothing is sent to the database.
    ''' </summary>
    Private Sub ToolStripButton17_Click(sender As Object, e As EventArgs) Handles ToolStripButton17.Click
        Try
            Me.TBEMLP_POLL_STEPSBindingSource.EndEdit()

            If Not Me.MyDataset.TBEMLP_POLL_STEPS.GetChanges Is Nothing Then
                Me.CHANGED_WHOStepsTextBox.Text = Environment.UserName
                Me.TBEMLP_POLL_STEPSBindingSource.EndEdit()
                Me.TBEMLP_POLL_STEPSTableAdapter.Update(Me.MyDataset.TBEMLP_POLL_STEPS)
            End If
        Catch ex As Exception
            MsgBox("Error in Save Steps: " & vbNewLine & ex.Message, MsgBoxStyle.Critical)
        End Try


    End Sub
End Class
