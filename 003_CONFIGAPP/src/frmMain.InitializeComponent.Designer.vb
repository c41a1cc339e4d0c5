Partial Class frmMain
    Inherits System.Windows.Forms.Form

    ' Builds the controls that the Designer files declare, in the order the code selects the tabs:
    ' TabControl1 0 profiles (XtraTabControl1: 0 processes, 1 working steps, 2 indexing steps),
    ' 1 database connection and service settings, 2 history, 3 e-mail accounts, 4 regex.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MyDataset = New MyDataset()
        Me.TBEMLP_POLL_PROFILESTableAdapter = New MyDatasetTableAdapters.TBEMLP_POLL_PROFILESTableAdapter()
        Me.TBEMLP_POLL_PROCESSTableAdapter = New MyDatasetTableAdapters.TBEMLP_POLL_PROCESSTableAdapter()
        Me.TBEMLP_POLL_STEPSTableAdapter = New MyDatasetTableAdapters.TBEMLP_POLL_STEPSTableAdapter()
        Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter = New MyDatasetTableAdapters.TBEMLP_POLL_INDEXING_STEPSTableAdapter()
        Me.TBDD_EMAIL_ACCOUNTTableAdapter = New MyDatasetTableAdapters.TBDD_EMAIL_ACCOUNTTableAdapter()
        Me.TBEMLP_HISTORYTableAdapter = New MyDatasetTableAdapters.TBEMLP_HISTORYTableAdapter()
        Me.TBEMLP_CONFIGTableAdapter = New MyDatasetTableAdapters.TBEMLP_CONFIGTableAdapter()
        Me.TableAdapterManager = New MyDatasetTableAdapters.TableAdapterManager() With {
            .TBDD_EMAIL_ACCOUNTTableAdapter = Me.TBDD_EMAIL_ACCOUNTTableAdapter,
            .TBEMLP_POLL_PROFILESTableAdapter = Me.TBEMLP_POLL_PROFILESTableAdapter,
            .TBEMLP_POLL_PROCESSTableAdapter = Me.TBEMLP_POLL_PROCESSTableAdapter,
            .TBEMLP_POLL_STEPSTableAdapter = Me.TBEMLP_POLL_STEPSTableAdapter,
            .TBEMLP_POLL_INDEXING_STEPSTableAdapter = Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter,
            .TBEMLP_HISTORYTableAdapter = Me.TBEMLP_HISTORYTableAdapter,
            .TBEMLP_CONFIGTableAdapter = Me.TBEMLP_CONFIGTableAdapter}

        ' Binding sources, initialized at the end once the controls exist; the child ones follow
        ' the relations of MyDataset.
        Me.TBEMLP_POLL_PROFILESBindingSource = New BindingSource(Me.components)
        Me.TBEMLP_POLL_PROCESSBindingSource = New BindingSource(Me.components)
        Me.TBEMLP_POLL_STEPSBindingSource = New BindingSource(Me.components)
        Me.TBEMLP_POLL_INDEXING_STEPSBindingSource = New BindingSource(Me.components)
        Me.TBDD_EMAIL_ACCOUNTBindingSource = New BindingSource(Me.components)
        Me.TBEMLP_HISTORYBindingSource = New BindingSource(Me.components)
        Me.TBEMLP_CONFIGBindingSource = New BindingSource(Me.components)
        Dim sources() As BindingSource = {Me.TBEMLP_POLL_INDEXING_STEPSBindingSource, Me.TBEMLP_POLL_STEPSBindingSource, Me.TBEMLP_POLL_PROCESSBindingSource,
            Me.TBEMLP_POLL_PROFILESBindingSource, Me.TBDD_EMAIL_ACCOUNTBindingSource, Me.TBEMLP_HISTORYBindingSource, Me.TBEMLP_CONFIGBindingSource}
        For Each source As System.ComponentModel.ISupportInitialize In sources
            source.BeginInit()
        Next
        Me.TBEMLP_POLL_PROFILESBindingSource.DataSource = Me.MyDataset
        Me.TBEMLP_POLL_PROFILESBindingSource.DataMember = "TBEMLP_POLL_PROFILES"
        FollowRelation(Me.TBEMLP_POLL_PROFILESBindingSource, Me.TBEMLP_POLL_PROCESSBindingSource, "FK_TBEMLP_POLL_PROCESS_PROFILE_ID")
        FollowRelation(Me.TBEMLP_POLL_PROCESSBindingSource, Me.TBEMLP_POLL_STEPSBindingSource, "FK_TBEMLP_POLL_STEPS_PROCESS_ID")
        FollowRelation(Me.TBEMLP_POLL_STEPSBindingSource, Me.TBEMLP_POLL_INDEXING_STEPSBindingSource, "FK_TBEMLP_POLL_INDEXING_STEPS_STEP_ID")
        Me.TBDD_EMAIL_ACCOUNTBindingSource.DataSource = Me.MyDataset
        Me.TBDD_EMAIL_ACCOUNTBindingSource.DataMember = "TBDD_EMAIL_ACCOUNT"
        Me.TBEMLP_HISTORYBindingSource.DataSource = Me.MyDataset
        Me.TBEMLP_HISTORYBindingSource.DataMember = "TBEMLP_HISTORY"
        Me.TBEMLP_CONFIGBindingSource.DataSource = Me.MyDataset
        Me.TBEMLP_CONFIGBindingSource.DataMember = "TBEMLP_CONFIG"

        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker() With {.WorkerReportsProgress = True}
        Me.FolderBrowserDialog1 = New FolderBrowserDialog()

        ' Tool strip (the manual runs and the account they use) and status strip.
        Me.ToolStrip1 = New ToolStrip()
        Me.tsbtnRunProfiles = New ToolStripButton("Run profiles of the account")
        Me.tsbtnRunLocalMail = New ToolStripButton("Run .eml files")
        Me.ToolStripLabel5 = New ToolStripLabel("E-mail account ID:")
        Me.ToolStripEmailAccountID = New ToolStripTextBox() With {.AutoSize = False, .Width = 140}
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.tsbtnRunProfiles, Me.tsbtnRunLocalMail, Me.ToolStripLabel5, Me.ToolStripEmailAccountID})
        Me.StatusStrip1 = New StatusStrip()
        Me.tslblstatus = New ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New ToolStripProgressBar() With {.Style = ProgressBarStyle.Marquee}
        Me.tslblRefresh = New ToolStripStatusLabel()
        Me.StatusStrip1.Items.AddRange(New ToolStripItem() {Me.tslblstatus, Me.ToolStripStatusLabel1, Me.ToolStripProgressBar1, Me.tslblRefresh})

        Me.TabControl1 = New TabControl() With {.Dock = DockStyle.Fill}
        Me.Profilkonfiguration = New TabPage("Profiles")
        Me.TabPage2 = New TabPage("Database / Service")
        Me.TabPage1 = New TabPage("History")
        Me.TabPage3 = New TabPage("E-mail accounts")
        Me.TabPage4 = New TabPage("Regex")
        Me.TabControl1.TabPages.AddRange(New TabPage() {Me.Profilkonfiguration, Me.TabPage2, Me.TabPage1, Me.TabPage3, Me.TabPage4})

        '--- 0 Profiles
        Dim page As Control = Me.Profilkonfiguration
        Me.BindingNavigator1 = New BindingNavigator(Me.components)
        Me.BindingNavigatorAddNewItem = New ToolStripButton()
        Me.BindingNavigatorCountItem = New ToolStripLabel()
        Me.BindingNavigatorDeleteItem = New ToolStripButton()
        Me.BindingNavigatorMoveFirstItem = New ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New ToolStripButton()
        Me.BindingNavigatorSeparator = New ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New ToolStripButton()
        Me.BindingNavigatorSeparator2 = New ToolStripSeparator()
        Me.ToolStripButton1 = New ToolStripButton("Save profile")
        InitNavigator(Me.BindingNavigator1, Me.TBEMLP_POLL_PROFILESBindingSource, Me.BindingNavigatorAddNewItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorDeleteItem,
                      Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem,
                      Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.ToolStripButton1)
        Me.GridControl4 = New DevExpress.XtraGrid.GridControl()
        Me.GridView4 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colPROFILE_NAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCOMMENT1 = New DevExpress.XtraGrid.Columns.GridColumn()
        InitGrid(Me.GridControl4, Me.GridView4, Me.TBEMLP_POLL_PROFILESBindingSource, Me.colPROFILE_NAME, "PROFILE_NAME", Me.colCOMMENT1, "COMMENT")
        Me.GridControl4.SetBounds(5, 30, 330, 200)
        page.Controls.Add(Me.GridControl4)
        Me.GUIDTextBox = New TextBox() With {.ReadOnly = True}
        Me.PROFILE_NAMETextBox = New TextBox()
        Me.POLL_TYPEComboBox = New ComboBox()
        Me.POLL_TYPEComboBox.Items.AddRange(New Object() {"IMAP", "POP"})
        ' The accounts through a binding source of their own: the same rows as the accounts page (Mono
        ' fails to add a row to a table that two views show) without moving its position.
        Me.ComboBox1 = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "NAME", .ValueMember = "GUID",
                                            .DataSource = New BindingSource(Me.TBDD_EMAIL_ACCOUNTBindingSource, "")}
        Me.COMMENTTextBox = New TextBox()
        Me.TextBox1 = New TextBox() With {.ReadOnly = True}
        Me.ACTIVECheckBox = New CheckBox()
        Me.ADDED_WHOTextBox = New TextBox() With {.ReadOnly = True}
        Me.ADDED_WHENTextBox = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHOProfilesTextBox = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHENTextBox = New TextBox() With {.ReadOnly = True}
        AddField(page, "GUID", Me.GUIDTextBox, 345, 30, 80, Me.TBEMLP_POLL_PROFILESBindingSource, "GUID")
        AddField(page, "Profile name", Me.PROFILE_NAMETextBox, 345, 56, 250, Me.TBEMLP_POLL_PROFILESBindingSource, "PROFILE_NAME")
        AddField(page, "Poll type", Me.POLL_TYPEComboBox, 345, 82, 120, Me.TBEMLP_POLL_PROFILESBindingSource, "POLL_TYPE")
        AddField(page, "E-mail account", Me.ComboBox1, 345, 108, 250, Nothing, Nothing)
        Me.ComboBox1.DataBindings.Add(New Binding("SelectedValue", Me.TBEMLP_POLL_PROFILESBindingSource, "EMAIL_CONF_ID", True, DataSourceUpdateMode.OnPropertyChanged))
        AddField(page, "Comment", Me.COMMENTTextBox, 345, 134, 250, Me.TBEMLP_POLL_PROFILESBindingSource, "COMMENT")
        AddField(page, Nothing, Me.TextBox1, 720, 134, 80, Nothing, Nothing)
        AddField(page, "Active", Me.ACTIVECheckBox, 345, 160, 120, Me.TBEMLP_POLL_PROFILESBindingSource, "ACTIVE")
        AddField(page, "Added who/when", Me.ADDED_WHOTextBox, 345, 186, 120, Me.TBEMLP_POLL_PROFILESBindingSource, "ADDED_WHO")
        AddField(page, Nothing, Me.ADDED_WHENTextBox, 590, 186, 140, Me.TBEMLP_POLL_PROFILESBindingSource, "ADDED_WHEN")
        AddField(page, "Changed who/when", Me.CHANGED_WHOProfilesTextBox, 345, 212, 120, Me.TBEMLP_POLL_PROFILESBindingSource, "CHANGED_WHO")
        AddField(page, Nothing, Me.CHANGED_WHENTextBox, 590, 212, 140, Me.TBEMLP_POLL_PROFILESBindingSource, "CHANGED_WHEN")

        Me.XtraTabControl1 = New DevExpress.XtraTab.XtraTabControl()
        Me.XtraTabControl1.SetBounds(5, 240, 975, 400)
        Me.XtraTabPage1 = New DevExpress.XtraTab.XtraTabPage() With {.Text = "Processes"}
        Me.XtraTabPage2 = New DevExpress.XtraTab.XtraTabPage() With {.Text = "Working Steps"}
        Me.XtraTabPage3 = New DevExpress.XtraTab.XtraTabPage() With {.Text = "Indexing Steps"}
        Me.XtraTabControl1.TabPages.AddRange(New TabPage() {Me.XtraTabPage1, Me.XtraTabPage2, Me.XtraTabPage3})
        page.Controls.Add(Me.XtraTabControl1)
        page.Controls.Add(Me.BindingNavigator1)

        '--- 0.0 Processes of the profile
        page = Me.XtraTabPage1
        Me.BindingNavigator2 = New BindingNavigator(Me.components)
        Me.ToolStripButton2 = New ToolStripButton()
        Me.ToolStripLabel1 = New ToolStripLabel()
        Me.ToolStripButton3 = New ToolStripButton()
        Me.ToolStripButton4 = New ToolStripButton()
        Me.ToolStripButton5 = New ToolStripButton()
        Me.ToolStripSeparator1 = New ToolStripSeparator()
        Me.ToolStripTextBox1 = New ToolStripTextBox()
        Me.ToolStripSeparator2 = New ToolStripSeparator()
        Me.ToolStripButton6 = New ToolStripButton()
        Me.ToolStripButton7 = New ToolStripButton()
        Me.ToolStripSeparator3 = New ToolStripSeparator()
        Me.ToolStripButton8 = New ToolStripButton("Save process")
        Me.ToolStripButton9 = New ToolStripButton("Reload all")
        Me.ToolStripButton10 = New ToolStripButton("Reload processes")
        InitNavigator(Me.BindingNavigator2, Me.TBEMLP_POLL_PROCESSBindingSource, Me.ToolStripButton2, Me.ToolStripLabel1, Me.ToolStripButton3, Me.ToolStripButton4,
                      Me.ToolStripButton5, Me.ToolStripSeparator1, Me.ToolStripTextBox1, Me.ToolStripSeparator2, Me.ToolStripButton6, Me.ToolStripButton7,
                      Me.ToolStripSeparator3, Me.ToolStripButton8, Me.ToolStripButton9, Me.ToolStripButton10)
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colPROCESS_NAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSTEP_NAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCOMMENT = New DevExpress.XtraGrid.Columns.GridColumn()
        InitGrid(Me.GridControl1, Me.GridView1, Me.TBEMLP_POLL_PROCESSBindingSource, Me.colPROCESS_NAME, "PROCESS_NAME", Me.colSTEP_NAME, "STEP_NAME", Me.colCOMMENT, "COMMENT")
        Me.GridControl1.SetBounds(3, 30, 250, 320)
        page.Controls.Add(Me.GridControl1)
        Dim bs As BindingSource = Me.TBEMLP_POLL_PROCESSBindingSource
        Me.GUIDProcessTextBox = New TextBox() With {.ReadOnly = True}
        Me.PROCESS_NAMEComboBox = New ComboBox()
        Me.PROCESS_NAMEComboBox.Items.AddRange(New Object() {"ProcessManager", "Attachment Sniffer", "ZugFeRD-Parser"})
        Me.STEP_NAMEComboBox = New ComboBox()
        Me.STEP_NAMEComboBox.Items.AddRange(New Object() {"Easy Approval", "Download Mail"})
        Me.Label9 = New Label() With {.Text = "Subject example", .AutoSize = True, .Location = New Point(260, 111), .Visible = False}
        Me.txtSubjectExample = New TextBox() With {.ReadOnly = True, .Visible = False}
        Me.lblDownloadPath = New Label() With {.Text = "Download-Path:", .AutoSize = True, .Location = New Point(260, 137)}
        Me.PATH_EMAIL_TEMPTextBox = New TextBox()
        Me.btnFBD_DonwloadPath = New Button() With {.Text = "...", .Size = New Size(30, 22), .Location = New Point(645, 134)}
        Me.PATH_EMAIL_ERRORSTextBox = New TextBox()
        Me.btnFBD_ErrorPath = New Button() With {.Text = "...", .Size = New Size(30, 22), .Location = New Point(645, 160)}
        Me.COPY_2_HDDCheckBox = New CheckBox()
        Me.PATH_ORIGINALTextBox = New TextBox() With {.Enabled = False}
        Me.DELETE_MAILCheckBox = New CheckBox()
        Me.ACTIVECheckBox1 = New CheckBox()
        Me.COMMENT_PROFILESTextBox = New TextBox()
        AddField(page, "GUID", Me.GUIDProcessTextBox, 260, 30, 80, bs, "GUID")
        AddField(page, "Process", Me.PROCESS_NAMEComboBox, 260, 56, 250, bs, "PROCESS_NAME")
        AddField(page, "Step", Me.STEP_NAMEComboBox, 260, 82, 250, bs, "STEP_NAME")
        AddField(page, Nothing, Me.txtSubjectExample, 380, 108, 260, Nothing, Nothing)
        page.Controls.AddRange(New Control() {Me.Label9, Me.lblDownloadPath, Me.btnFBD_DonwloadPath, Me.btnFBD_ErrorPath})
        AddField(page, Nothing, Me.PATH_EMAIL_TEMPTextBox, 380, 134, 260, bs, "PATH_EMAIL_TEMP")
        AddField(page, "Error path", Me.PATH_EMAIL_ERRORSTextBox, 260, 160, 260, bs, "PATH_EMAIL_ERRORS")
        AddField(page, "Copy to disk", Me.COPY_2_HDDCheckBox, 260, 186, 120, bs, "COPY_2_HDD")
        AddField(page, "Original path", Me.PATH_ORIGINALTextBox, 260, 212, 260, bs, "PATH_ORIGINAL")
        AddField(page, "Delete mail", Me.DELETE_MAILCheckBox, 260, 238, 120, bs, "DELETE_MAIL")
        AddField(page, "Active", Me.ACTIVECheckBox1, 260, 264, 120, bs, "ACTIVE")
        AddField(page, "Comment", Me.COMMENT_PROFILESTextBox, 260, 290, 260, bs, "COMMENT")
        Me.WM_IMPORTCheckBox = New CheckBox()
        AddField(page, "windream import", Me.WM_IMPORTCheckBox, 690, 30, 120, bs, "WM_IMPORT")
        Me.GroupBox2 = New GroupBox() With {.Text = "windream", .Enabled = False}
        Me.GroupBox2.SetBounds(690, 54, 275, 180)
        page.Controls.Add(Me.GroupBox2)
        Me.WM_OBJEKTTYPEComboBox = New ComboBox()
        Me.WM_VECTOR_LOGComboBox = New ComboBox()
        Me.WM_PATHTextBox = New TextBox()
        Me.WM_FILE_NAMETextBox = New TextBox()
        Me.WM_IDX_BODY_TEXTComboBox = New ComboBox()
        Me.WM_IDX_BODY_SUBSTR_LENGTHTextBox = New TextBox()
        AddField(Me.GroupBox2, "Object type", Me.WM_OBJEKTTYPEComboBox, 5, 20, 140, bs, "WM_OBJEKTTYPE")
        AddField(Me.GroupBox2, "Vector log index", Me.WM_VECTOR_LOGComboBox, 5, 46, 140, bs, "WM_VECTOR_LOG")
        AddField(Me.GroupBox2, "Path", Me.WM_PATHTextBox, 5, 72, 140, bs, "WM_PATH")
        AddField(Me.GroupBox2, "File name", Me.WM_FILE_NAMETextBox, 5, 98, 140, bs, "WM_FILE_NAME")
        AddField(Me.GroupBox2, "Body index", Me.WM_IDX_BODY_TEXTComboBox, 5, 124, 140, bs, "WM_IDX_BODY_TEXT")
        AddField(Me.GroupBox2, "Body length", Me.WM_IDX_BODY_SUBSTR_LENGTHTextBox, 5, 150, 60, bs, "WM_IDX_BODY_SUBSTR_LENGTH")
        Me.ADDED_WHOTextBox1 = New TextBox() With {.ReadOnly = True}
        Me.ADDED_WHENTextBox1 = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHOProcessTextBox = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHENTextBox1 = New TextBox() With {.ReadOnly = True}
        AddField(page, "Added", Me.ADDED_WHOTextBox1, 260, 316, 120, bs, "ADDED_WHO")
        AddField(page, Nothing, Me.ADDED_WHENTextBox1, 505, 316, 140, bs, "ADDED_WHEN")
        AddField(page, "Changed", Me.CHANGED_WHOProcessTextBox, 260, 342, 120, bs, "CHANGED_WHO")
        AddField(page, Nothing, Me.CHANGED_WHENTextBox1, 505, 342, 140, bs, "CHANGED_WHEN")
        page.Controls.Add(Me.BindingNavigator2)

        '--- 0.1 Working steps of the process
        page = Me.XtraTabPage2
        bs = Me.TBEMLP_POLL_STEPSBindingSource
        Me.BindingNavigator3 = New BindingNavigator(Me.components)
        Me.ToolStripButton11 = New ToolStripButton()
        Me.ToolStripLabel2 = New ToolStripLabel()
        Me.ToolStripButton12 = New ToolStripButton()
        Me.ToolStripButton13 = New ToolStripButton()
        Me.ToolStripButton14 = New ToolStripButton()
        Me.ToolStripSeparator4 = New ToolStripSeparator()
        Me.ToolStripTextBox2 = New ToolStripTextBox()
        Me.ToolStripSeparator5 = New ToolStripSeparator()
        Me.ToolStripButton15 = New ToolStripButton()
        Me.ToolStripButton16 = New ToolStripButton()
        Me.ToolStripSeparator6 = New ToolStripSeparator()
        Me.ToolStripButton17 = New ToolStripButton("Save step")
        Me.ToolStripButton18 = New ToolStripButton("Reload steps")
        InitNavigator(Me.BindingNavigator3, bs, Me.ToolStripButton11, Me.ToolStripLabel2, Me.ToolStripButton12, Me.ToolStripButton13, Me.ToolStripButton14,
                      Me.ToolStripSeparator4, Me.ToolStripTextBox2, Me.ToolStripSeparator5, Me.ToolStripButton15, Me.ToolStripButton16, Me.ToolStripSeparator6,
                      Me.ToolStripButton17, Me.ToolStripButton18)
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colSTEP_NAME1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colKEYWORDS_BODY = New DevExpress.XtraGrid.Columns.GridColumn()
        InitGrid(Me.GridControl2, Me.GridView2, bs, Me.colSTEP_NAME1, "STEP_NAME", Me.colKEYWORDS_BODY, "KEYWORDS_BODY")
        Me.GridControl2.SetBounds(3, 30, 250, 320)
        page.Controls.Add(Me.GridControl2)
        Me.GUIDPollStepsTextBox = New TextBox() With {.ReadOnly = True}
        Me.STEP_NAMETextBox = New TextBox()
        Me.KEYWORDS_BODYTextBox = New TextBox()
        Me.COMMENTTextBox1 = New TextBox()
        Me.ACTIVECheckBox2 = New CheckBox()
        Me.ADDED_WHOTextBox2 = New TextBox() With {.ReadOnly = True}
        Me.ADDED_WHENTextBox2 = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHOStepsTextBox = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHENTextBox2 = New TextBox() With {.ReadOnly = True}
        AddField(page, "GUID", Me.GUIDPollStepsTextBox, 260, 30, 80, bs, "GUID")
        AddField(page, "Step name", Me.STEP_NAMETextBox, 260, 56, 250, bs, "STEP_NAME")
        AddField(page, "Keywords (a;b)", Me.KEYWORDS_BODYTextBox, 260, 82, 400, bs, "KEYWORDS_BODY")
        AddField(page, "Comment", Me.COMMENTTextBox1, 260, 108, 400, bs, "COMMENT")
        AddField(page, "Active", Me.ACTIVECheckBox2, 260, 134, 120, bs, "ACTIVE")
        AddField(page, "Added", Me.ADDED_WHOTextBox2, 260, 160, 120, bs, "ADDED_WHO")
        AddField(page, Nothing, Me.ADDED_WHENTextBox2, 505, 160, 140, bs, "ADDED_WHEN")
        AddField(page, "Changed", Me.CHANGED_WHOStepsTextBox, 260, 186, 120, bs, "CHANGED_WHO")
        AddField(page, Nothing, Me.CHANGED_WHENTextBox2, 505, 186, 140, bs, "CHANGED_WHEN")
        page.Controls.Add(Me.BindingNavigator3)

        '--- 0.2 Indexing steps of the working step
        page = Me.XtraTabPage3
        bs = Me.TBEMLP_POLL_INDEXING_STEPSBindingSource
        Me.BindingNavigator4 = New BindingNavigator(Me.components)
        Me.ToolStripButton19 = New ToolStripButton()
        Me.ToolStripLabel3 = New ToolStripLabel()
        Me.ToolStripButton20 = New ToolStripButton()
        Me.ToolStripButton21 = New ToolStripButton()
        Me.ToolStripButton22 = New ToolStripButton()
        Me.ToolStripSeparator7 = New ToolStripSeparator()
        Me.ToolStripTextBox3 = New ToolStripTextBox()
        Me.ToolStripSeparator8 = New ToolStripSeparator()
        Me.ToolStripButton23 = New ToolStripButton()
        Me.ToolStripButton24 = New ToolStripButton()
        Me.ToolStripSeparator9 = New ToolStripSeparator()
        Me.ToolStripButton25 = New ToolStripButton("Save indexing step")
        Me.ToolStripButton26 = New ToolStripButton("Reload indexing steps")
        InitNavigator(Me.BindingNavigator4, bs, Me.ToolStripButton19, Me.ToolStripLabel3, Me.ToolStripButton20, Me.ToolStripButton21, Me.ToolStripButton22,
                      Me.ToolStripSeparator7, Me.ToolStripTextBox3, Me.ToolStripSeparator8, Me.ToolStripButton23, Me.ToolStripButton24, Me.ToolStripSeparator9,
                      Me.ToolStripButton25, Me.ToolStripButton26)
        Me.GridControl3 = New DevExpress.XtraGrid.GridControl()
        Me.GridView3 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colINDEXNAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colINDEXVALUE = New DevExpress.XtraGrid.Columns.GridColumn()
        InitGrid(Me.GridControl3, Me.GridView3, bs, Me.colINDEXNAME, "INDEXNAME", Me.colINDEXVALUE, "INDEXVALUE")
        Me.GridControl3.SetBounds(3, 30, 250, 320)
        page.Controls.Add(Me.GridControl3)
        Me.GUIDTextBox1 = New TextBox() With {.ReadOnly = True}
        Me.INDEXNAMEIndexStepsComboBox = New ComboBox()
        Me.INDEXVALUETextBox = New TextBox()
        Me.SEQUENCENumericUpDown = New NumericUpDown() With {.Maximum = 1000}
        Me.ACTIVECheckBox3 = New CheckBox()
        Me.USE_FOR_DIRECT_ANSWERCheckBox = New CheckBox()
        Me.ADDED_WHOTextBox3 = New TextBox() With {.ReadOnly = True}
        Me.ADDED_WHENTextBox3 = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHOIndexingStepsTextBox = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHENTextBox3 = New TextBox() With {.ReadOnly = True}
        AddField(page, "GUID", Me.GUIDTextBox1, 260, 30, 80, bs, "GUID")
        AddField(page, "Index name", Me.INDEXNAMEIndexStepsComboBox, 260, 56, 250, bs, "INDEXNAME")
        AddField(page, "Index value", Me.INDEXVALUETextBox, 260, 82, 400, bs, "INDEXVALUE")
        AddField(page, "Sequence", Me.SEQUENCENumericUpDown, 260, 108, 80, bs, "SEQUENCE")
        AddField(page, "Active", Me.ACTIVECheckBox3, 260, 134, 120, bs, "ACTIVE")
        AddField(page, "Direct answer", Me.USE_FOR_DIRECT_ANSWERCheckBox, 260, 160, 120, bs, "USE_FOR_DIRECT_ANSWER")
        AddField(page, "Added", Me.ADDED_WHOTextBox3, 260, 186, 120, bs, "ADDED_WHO")
        AddField(page, Nothing, Me.ADDED_WHENTextBox3, 505, 186, 140, bs, "ADDED_WHEN")
        AddField(page, "Changed", Me.CHANGED_WHOIndexingStepsTextBox, 260, 212, 120, bs, "CHANGED_WHO")
        AddField(page, Nothing, Me.CHANGED_WHENTextBox3, 505, 212, 140, bs, "CHANGED_WHEN")
        page.Controls.Add(Me.BindingNavigator4)

        '--- 1 Database connection and service settings (TBEMLP_CONFIG)
        page = Me.TabPage2
        Me.GroupBox1 = New GroupBox() With {.Text = "Database connection"}
        Me.GroupBox1.SetBounds(10, 10, 470, 200)
        Me.txtServer = New TextBox()
        Me.chkbxUserAut = New CheckBox()
        Me.txtUser = New TextBox()
        Me.txtPasswort = New TextBox() With {.PasswordChar = "*"c}
        Me.cmbDatenbank = New ComboBox()
        Me.BtnConnect = New Button() With {.Text = "Test and save connection", .Size = New Size(200, 26), .Location = New Point(130, 160)}
        AddField(Me.GroupBox1, "Server", Me.txtServer, 10, 25, 250, Nothing, Nothing)
        AddField(Me.GroupBox1, "Windows login", Me.chkbxUserAut, 10, 52, 150, Nothing, Nothing)
        AddField(Me.GroupBox1, "User", Me.txtUser, 10, 78, 200, Nothing, Nothing)
        AddField(Me.GroupBox1, "Password", Me.txtPasswort, 10, 104, 200, Nothing, Nothing)
        AddField(Me.GroupBox1, "Database (click)", Me.cmbDatenbank, 10, 130, 250, Nothing, Nothing)
        Me.GroupBox1.Controls.Add(Me.BtnConnect)
        bs = Me.TBEMLP_CONFIGBindingSource
        Me.GroupBox3 = New GroupBox() With {.Text = "Service"}
        Me.GroupBox3.SetBounds(500, 10, 470, 200)
        Me.CHECK_INTERVALL_MINUTESNumericUpDown = New NumericUpDown() With {.Minimum = 1, .Maximum = 1440}
        Me.LOG_ERRORS_ONLYCheckBox = New CheckBox()
        Me.CHANGED_WHOTextBox = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHENTextBox4 = New TextBox() With {.ReadOnly = True}
        Me.btnShowLogpath = New Button() With {.Text = "Open log folder", .Size = New Size(200, 26), .Location = New Point(130, 160)}
        AddField(Me.GroupBox3, "Check every (min)", Me.CHECK_INTERVALL_MINUTESNumericUpDown, 10, 25, 80, bs, "CHECK_INTERVALL_MINUTES")
        AddField(Me.GroupBox3, "Log errors only", Me.LOG_ERRORS_ONLYCheckBox, 10, 52, 150, bs, "LOG_ERRORS_ONLY")
        AddField(Me.GroupBox3, "Changed who", Me.CHANGED_WHOTextBox, 10, 78, 150, bs, "CHANGED_WHO")
        AddField(Me.GroupBox3, "Changed when", Me.CHANGED_WHENTextBox4, 10, 104, 150, bs, "CHANGED_WHEN")
        Me.GroupBox3.Controls.Add(Me.btnShowLogpath)
        page.Controls.AddRange(New Control() {Me.GroupBox1, Me.GroupBox3})

        '--- 2 History
        page = Me.TabPage1
        Me.BindingNavigator5 = New BindingNavigator(Me.components)
        Me.ToolStripLabel4 = New ToolStripLabel()
        Me.ToolStripButton29 = New ToolStripButton()
        Me.ToolStripButton30 = New ToolStripButton()
        Me.ToolStripSeparator10 = New ToolStripSeparator()
        Me.ToolStripTextBox4 = New ToolStripTextBox()
        Me.ToolStripSeparator11 = New ToolStripSeparator()
        Me.ToolStripButton31 = New ToolStripButton()
        Me.ToolStripButton32 = New ToolStripButton()
        Me.ToolStripSeparator12 = New ToolStripSeparator()
        Me.ToolStripButton34 = New ToolStripButton("Reload history")
        InitNavigator(Me.BindingNavigator5, Me.TBEMLP_HISTORYBindingSource, Nothing, Me.ToolStripLabel4, Nothing, Me.ToolStripButton29, Me.ToolStripButton30,
                      Me.ToolStripSeparator10, Me.ToolStripTextBox4, Me.ToolStripSeparator11, Me.ToolStripButton31, Me.ToolStripButton32, Me.ToolStripSeparator12,
                      Me.ToolStripButton34)
        Me.GridControl5 = New DevExpress.XtraGrid.GridControl()
        Me.GridView5 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colGUID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colWORK_PROCESS = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_DATE = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_MSGID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_SUBJECT = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_BODY = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_SUBSTRING1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_SUBSTRING2 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colADDED_WHEN = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCOMMENT2 = New DevExpress.XtraGrid.Columns.GridColumn()
        InitGrid(Me.GridControl5, Me.GridView5, Me.TBEMLP_HISTORYBindingSource, Me.colGUID, "GUID", Me.colWORK_PROCESS, "WORK_PROCESS", Me.colEMAIL_DATE, "EMAIL_DATE",
                 Me.colEMAIL_MSGID, "EMAIL_MSGID", Me.colEMAIL_SUBJECT, "EMAIL_SUBJECT", Me.colEMAIL_BODY, "EMAIL_BODY", Me.colEMAIL_SUBSTRING1, "EMAIL_SUBSTRING1",
                 Me.colEMAIL_SUBSTRING2, "EMAIL_SUBSTRING2", Me.colADDED_WHEN, "ADDED_WHEN", Me.colCOMMENT2, "COMMENT")
        Me.GridControl5.Dock = DockStyle.Fill
        page.Controls.Add(Me.GridControl5)
        page.Controls.Add(Me.BindingNavigator5)

        '--- 3 E-mail accounts
        page = Me.TabPage3
        bs = Me.TBDD_EMAIL_ACCOUNTBindingSource
        Me.BindingNavigator6 = New BindingNavigator(Me.components)
        Me.BindingNavigatorAddNewItem1 = New ToolStripButton()
        Me.BindingNavigatorCountItem1 = New ToolStripLabel()
        Me.BindingNavigatorDeleteItem1 = New ToolStripButton()
        Me.BindingNavigatorMoveFirstItem1 = New ToolStripButton()
        Me.BindingNavigatorMovePreviousItem1 = New ToolStripButton()
        Me.BindingNavigatorSeparator3 = New ToolStripSeparator()
        Me.BindingNavigatorPositionItem1 = New ToolStripTextBox()
        Me.BindingNavigatorSeparator4 = New ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem1 = New ToolStripButton()
        Me.BindingNavigatorMoveLastItem1 = New ToolStripButton()
        Me.BindingNavigatorSeparator5 = New ToolStripSeparator()
        Me.ToolStripButton27 = New ToolStripButton("Save account")
        InitNavigator(Me.BindingNavigator6, bs, Me.BindingNavigatorAddNewItem1, Me.BindingNavigatorCountItem1, Me.BindingNavigatorDeleteItem1,
                      Me.BindingNavigatorMoveFirstItem1, Me.BindingNavigatorMovePreviousItem1, Me.BindingNavigatorSeparator3, Me.BindingNavigatorPositionItem1,
                      Me.BindingNavigatorSeparator4, Me.BindingNavigatorMoveNextItem1, Me.BindingNavigatorMoveLastItem1, Me.BindingNavigatorSeparator5, Me.ToolStripButton27)
        Me.GridControl6 = New DevExpress.XtraGrid.GridControl()
        Me.GridView6 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colNAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_FROM = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colEMAIL_USER = New DevExpress.XtraGrid.Columns.GridColumn()
        InitGrid(Me.GridControl6, Me.GridView6, bs, Me.colNAME, "NAME", Me.colEMAIL_FROM, "EMAIL_FROM", Me.colEMAIL_USER, "EMAIL_USER")
        Me.GridControl6.SetBounds(5, 30, 330, 560)
        page.Controls.Add(Me.GridControl6)
        Me.EMAILIDTextBox = New TextBox() With {.ReadOnly = True}
        Me.NAMETextBox = New TextBox()
        Me.EMAIL_FROMTextBox = New TextBox()
        Me.EMAIL_SMTPTextBox = New TextBox()
        Me.EMAIL_USERTextBox = New TextBox()
        Me.EMAIL_PWTextBox = New TextBox() With {.ReadOnly = True}
        Me.PORTTextBox = New TextBox()
        Me.PORT_INTextBox = New TextBox()
        Me.AUTH_TYPEComboBox = New ComboBox()
        Me.AUTH_TYPEComboBox.Items.AddRange(New Object() {"NONE", "SSL", "TLS"})
        Me.ARCHIVE_FOLDERTextBox = New TextBox()
        Me.ACTIVECheckBox4 = New CheckBox()
        Me.ADDED_WHOTextBox4 = New TextBox() With {.ReadOnly = True}
        Me.ADDED_WHENTextBox4 = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHOTextBox1 = New TextBox() With {.ReadOnly = True}
        Me.CHANGED_WHENTextBox5 = New TextBox() With {.ReadOnly = True}
        AddField(page, "GUID", Me.EMAILIDTextBox, 345, 30, 80, bs, "GUID")
        AddField(page, "Name", Me.NAMETextBox, 345, 56, 250, bs, "NAME")
        AddField(page, "From", Me.EMAIL_FROMTextBox, 345, 82, 250, bs, "EMAIL_FROM")
        AddField(page, "Server", Me.EMAIL_SMTPTextBox, 345, 108, 250, bs, "EMAIL_SMTP")
        AddField(page, "User", Me.EMAIL_USERTextBox, 345, 134, 250, bs, "EMAIL_USER")
        AddField(page, "Password (enc.)", Me.EMAIL_PWTextBox, 345, 160, 250, bs, "EMAIL_PW")
        AddField(page, "SMTP port", Me.PORTTextBox, 345, 186, 60, bs, "PORT")
        AddField(page, "IMAP/POP port", Me.PORT_INTextBox, 345, 212, 60, bs, "PORT_IN")
        AddField(page, "Security", Me.AUTH_TYPEComboBox, 345, 238, 100, bs, "AUTH_TYPE")
        AddField(page, "Archive folder", Me.ARCHIVE_FOLDERTextBox, 345, 264, 250, bs, "ARCHIVE_FOLDER")
        AddField(page, "Active", Me.ACTIVECheckBox4, 345, 290, 120, bs, "ACTIVE")
        AddField(page, "Added", Me.ADDED_WHOTextBox4, 345, 316, 120, bs, "ADDED_WHO")
        AddField(page, Nothing, Me.ADDED_WHENTextBox4, 595, 316, 140, bs, "ADDED_WHEN")
        AddField(page, "Changed", Me.CHANGED_WHOTextBox1, 345, 342, 120, bs, "CHANGED_WHO")
        AddField(page, Nothing, Me.CHANGED_WHENTextBox5, 595, 342, 140, bs, "CHANGED_WHEN")
        Me.txtnewpasswort = New TextBox() With {.PasswordChar = "*"c}
        Me.Button4 = New Button() With {.Text = "Encrypt and save", .Size = New Size(150, 24), .Location = New Point(725, 380)}
        Me.txtTestmail = New TextBox()
        Me.btnsendtestmail = New Button() With {.Text = "Send test mail", .Size = New Size(150, 24), .Location = New Point(725, 406)}
        Me.btntestImap = New Button() With {.Text = "Test IMAP login", .Size = New Size(150, 24), .Location = New Point(465, 436)}
        Me.btnCheckIMAPObjects = New Button() With {.Text = "Count unseen mails", .Size = New Size(150, 24), .Location = New Point(625, 436), .Visible = False}
        AddField(page, "New password", Me.txtnewpasswort, 345, 380, 250, Nothing, Nothing)
        AddField(page, "Test mail to", Me.txtTestmail, 345, 406, 250, Nothing, Nothing)
        page.Controls.AddRange(New Control() {Me.Button4, Me.btnsendtestmail, Me.btntestImap, Me.btnCheckIMAPObjects})
        page.Controls.Add(Me.BindingNavigator6)

        '--- 4 Regex (TBDD_FUNCTION_REGEX, read and written by frmMain's own SQL)
        page = Me.TabPage4
        Me.Label8 = New Label() With {.Text = "Regex 1 (EMAIL_PROFILER - RemoveHTMLText)", .AutoSize = True, .Location = New Point(10, 10)}
        Me.txtRegex1 = New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
        Me.txtRegex1.SetBounds(10, 30, 800, 50)
        Me.btnsaveRegex = New Button() With {.Text = "Save Regex 1", .Size = New Size(140, 24), .Location = New Point(820, 30)}
        Me.Label13 = New Label() With {.Text = "Regex 2 (EMAIL_PROFILER - RemoveHTMLText1)", .AutoSize = True, .Location = New Point(10, 90)}
        Me.txtRegex2 = New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Vertical}
        Me.txtRegex2.SetBounds(10, 110, 800, 50)
        Me.Button5 = New Button() With {.Text = "Save Regex 2", .Size = New Size(140, 24), .Location = New Point(820, 110)}
        Me.GroupBox4 = New GroupBox() With {.Text = "Test on HTML (paste a mail body)"}
        Me.GroupBox4.SetBounds(10, 170, 950, 420)
        Me.txthtmlEmail = New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Both}
        Me.txthtmlEmail.SetBounds(10, 20, 440, 390)
        Me.btnTestRegEx = New Button() With {.Text = "Test >>", .Size = New Size(70, 24), .Location = New Point(460, 20)}
        Me.Label14 = New Label() With {.Text = "Result", .AutoSize = True, .Location = New Point(540, 4)}
        Me.txtResultRegEx = New TextBox() With {.Multiline = True, .ScrollBars = ScrollBars.Both}
        Me.txtResultRegEx.SetBounds(540, 20, 400, 390)
        Me.GroupBox4.Controls.AddRange(New Control() {Me.txthtmlEmail, Me.btnTestRegEx, Me.Label14, Me.txtResultRegEx})
        page.Controls.AddRange(New Control() {Me.Label8, Me.txtRegex1, Me.btnsaveRegex, Me.Label13, Me.txtRegex2, Me.Button5, Me.GroupBox4})

        ShowSavedRows(Me.TBEMLP_POLL_PROFILESTableAdapter.Adapter, Me.TBEMLP_POLL_PROFILESBindingSource)
        ShowSavedRows(Me.TBEMLP_POLL_PROCESSTableAdapter.Adapter, Me.TBEMLP_POLL_PROCESSBindingSource)
        ShowSavedRows(Me.TBEMLP_POLL_STEPSTableAdapter.Adapter, Me.TBEMLP_POLL_STEPSBindingSource)
        ShowSavedRows(Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter.Adapter, Me.TBEMLP_POLL_INDEXING_STEPSBindingSource)
        ShowSavedRows(Me.TBDD_EMAIL_ACCOUNTTableAdapter.Adapter, Me.TBDD_EMAIL_ACCOUNTBindingSource)

        ' The handlers that carry no Handles clause.
        AddHandler Me.btnCheckIMAPObjects.Click, AddressOf Me.btnCheckIMAPObjects_Click
        AddHandler Me.AUTH_TYPEComboBox.SelectedIndexChanged, AddressOf Me.AUTH_TYPEComboBox_SelectedIndexChanged
        AddHandler Me.ToolStripButton1.Click, AddressOf Me.TBEMLP_POLL_PROFILESBindingNavigatorSaveItem_Click

        Me.ClientSize = New Size(1000, 720)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Text = "EMLProfiler - Configuration"
        ' Children first, so that each one has its list when its parent tells of its first row.
        For Each source As System.ComponentModel.ISupportInitialize In sources
            source.EndInit()
        Next
    End Sub

    ''' <summary>
    ''' Keeps child on the rows of the relation that belong to parent's current row and gives new
    ''' child rows that row's key. Child is bound to its own table and filtered: under Mono a
    ''' BindingSource chained through a relation fails (and loses the relation) while a list above
    ''' it is empty.
    ''' </summary>
    Private Sub FollowRelation(parent As BindingSource, child As BindingSource, relationName As String)
        Dim relation As DataRelation = Me.MyDataset.Relations(relationName)
        Dim column As DataColumn = relation.ChildColumns(0)
        child.DataSource = Me.MyDataset
        child.DataMember = relation.ChildTable.TableName
        Dim follow As EventHandler =
            Sub(sender As Object, e As EventArgs)
                Dim key As Object = DBNull.Value
                If parent.Position >= 0 AndAlso parent.Position < parent.Count Then
                    key = CType(parent.Current, DataRowView)(relation.ParentColumns(0).ColumnName)
                End If
                column.DefaultValue = key
                Dim filter As String = column.ColumnName & If(IsDBNull(key), " IS NULL", " = " & CStr(key))
                If child.Filter <> filter Then child.Filter = filter
            End Sub
        AddHandler parent.CurrentChanged, follow
        AddHandler parent.CurrentItemChanged, follow
        AddHandler CType(child, System.ComponentModel.ISupportInitializeNotification).Initialized, follow
        ' Again before a new child row: a parent row saved since then has its key from the database.
        AddHandler child.AddingNew, Sub(sender As Object, e As System.ComponentModel.AddingNewEventArgs) follow(sender, e)
    End Sub

    ''' <summary>
    ''' Shows what a save read back (the new GUID, the dates) once the save is done: under Mono a
    ''' binding does not follow the changes of a row that was added through the binding source.
    ''' </summary>
    Private Sub ShowSavedRows(adapter As System.Data.SqlClient.SqlDataAdapter, source As BindingSource)
        AddHandler adapter.RowUpdated, Sub(sender As Object, e As System.Data.SqlClient.SqlRowUpdatedEventArgs)
                                           If Me.IsHandleCreated Then Me.BeginInvoke(New MethodInvoker(Sub() source.ResetBindings(False)))
                                       End Sub
    End Sub

    ''' <summary>
    ''' A caption (when given) and the control beside it, bound to column when a source is given. The
    ''' binding writes on each change: the saves stamp CHANGED_WHO by setting a text box, and under
    ''' Mono EndEdit does not read the controls.
    ''' </summary>
    Private Shared Sub AddField(parent As Control, caption As String, field As Control, x As Integer, y As Integer, width As Integer,
                                source As BindingSource, column As String)
        If caption IsNot Nothing Then
            parent.Controls.Add(New Label() With {.Text = caption, .AutoSize = True, .Location = New Point(x, y + 3)})
            x += 120
        End If
        field.SetBounds(x, y, width, field.Height)
        parent.Controls.Add(field)
        If source Is Nothing Then Return
        Dim name As String = "Text"
        If TypeOf field Is CheckBox Then
            name = "Checked"
        ElseIf TypeOf field Is NumericUpDown Then
            name = "Value"
        End If
        Dim binding As New Binding(name, source, column, True, DataSourceUpdateMode.OnPropertyChanged)
        ' An empty box stands for no value (Mono would parse "" as a number and fail).
        AddHandler binding.Parse, Sub(sender As Object, e As ConvertEventArgs)
                                      If TypeOf e.Value Is String AndAlso CStr(e.Value) = "" AndAlso e.DesiredType IsNot GetType(String) Then e.Value = DBNull.Value
                                  End Sub
        field.DataBindings.Add(binding)
        If TypeOf field Is ComboBox Then
            ' Under Mono an empty value leaves the list's old choice selected, and a choice from the
            ' list is not written: the choice follows the row, and a new choice is written.
            Dim combo = CType(field, ComboBox)
            Dim following As Boolean
            AddHandler source.CurrentChanged, Sub(sender As Object, e As EventArgs)
                                                  If source.Position < 0 Then Return
                                                  Dim value = CType(source.Current, DataRowView)(column)
                                                  Dim index = combo.Items.IndexOf(value)
                                                  following = True
                                                  If index >= 0 OrElse Convert.ToString(value) = "" Then combo.SelectedIndex = index
                                                  following = False
                                              End Sub
            AddHandler combo.SelectedIndexChanged, Sub(sender As Object, e As EventArgs)
                                                       If Not following AndAlso combo.SelectedIndex >= 0 Then binding.WriteValue()
                                                   End Sub
        End If
    End Sub

    ''' <summary>A binding navigator over source with its standard items (Nothing: left out) and the given extra buttons.</summary>
    Private Shared Sub InitNavigator(nav As BindingNavigator, source As BindingSource, addNew As ToolStripButton, count As ToolStripLabel, delete As ToolStripButton,
                                     first As ToolStripButton, previous As ToolStripButton, sep As ToolStripSeparator, position As ToolStripTextBox,
                                     sep1 As ToolStripSeparator, [next] As ToolStripButton, last As ToolStripButton, sep2 As ToolStripSeparator,
                                     ParamArray extra() As ToolStripButton)
        nav.BindingSource = source
        ' The add button is not the navigator's AddNewItem: under Mono BindingSource.AddNew leaves
        ' the position on the old row, so the button moves to the new row itself.
        If addNew IsNot Nothing Then
            AddHandler addNew.Click, Sub(sender As Object, e As EventArgs)
                                         source.AddNew()
                                         source.Position = source.Count - 1
                                     End Sub
        End If
        nav.CountItem = count
        nav.DeleteItem = delete
        nav.MoveFirstItem = first
        nav.MovePreviousItem = previous
        nav.PositionItem = position
        nav.MoveNextItem = [next]
        nav.MoveLastItem = last
        position.Width = 40
        If addNew IsNot Nothing Then addNew.Text = "+"
        If delete IsNot Nothing Then delete.Text = "X"
        first.Text = "|<"
        previous.Text = "<"
        [next].Text = ">"
        last.Text = ">|"
        count.Text = "of {0}"
        For Each item As ToolStripItem In New ToolStripItem() {addNew, count, delete, sep, first, previous, sep1, position, [next], last, sep2}
            If item IsNot Nothing Then nav.Items.Add(item)
        Next
        nav.Items.AddRange(extra)
    End Sub

    ''' <summary>A grid showing source through the given columns (column, field name, column, field name, ...).</summary>
    Private Shared Sub InitGrid(grid As DevExpress.XtraGrid.GridControl, view As DevExpress.XtraGrid.Views.Grid.GridView, source As BindingSource,
                                ParamArray columns() As Object)
        For i As Integer = 0 To columns.Length - 1 Step 2
            Dim column As DevExpress.XtraGrid.Columns.GridColumn = CType(columns(i), DevExpress.XtraGrid.Columns.GridColumn)
            column.FieldName = CStr(columns(i + 1))
            column.Name = "col" & column.FieldName
            column.Caption = column.FieldName
            view.Columns.Add(column)
        Next
        grid.MainView = view
        grid.DataSource = source
        grid.ReadOnly = True
    End Sub

End Class
