Option Strict Off
Option Explicit On

'''<summary>
'''The typed DataSet of the form: the seven tables of DD_ECM it edits or shows (columns and types as
'''the schema 010_EMLProfiler/sql/EMLProfiler.sql has them) and the relations that the child binding
'''sources follow: profile to processes to working steps to indexing steps.
'''</summary>
<Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true)>  _
Partial Public Class MyDataset
    Inherits Global.System.Data.DataSet

    Public Sub New()
        MyBase.New()
        Me.DataSetName = "MyDataset"
        Me.Tables.Add(New TBDD_EMAIL_ACCOUNTDataTable())
        Me.Tables.Add(New TBEMLP_POLL_PROFILESDataTable())
        Me.Tables.Add(New TBEMLP_POLL_PROCESSDataTable())
        Me.Tables.Add(New TBEMLP_POLL_STEPSDataTable())
        Me.Tables.Add(New TBEMLP_POLL_INDEXING_STEPSDataTable())
        Me.Tables.Add(New TBEMLP_HISTORYDataTable())
        Me.Tables.Add(New TBEMLP_CONFIGDataTable())
        ' Relations only (no constraints), so each table can be filled or cleared on its own.
        Me.Relations.Add("FK_TBEMLP_POLL_PROCESS_PROFILE_ID", Me.TBEMLP_POLL_PROFILES.Columns("GUID"), Me.TBEMLP_POLL_PROCESS.Columns("PROFILE_ID"), false)
        Me.Relations.Add("FK_TBEMLP_POLL_STEPS_PROCESS_ID", Me.TBEMLP_POLL_PROCESS.Columns("GUID"), Me.TBEMLP_POLL_STEPS.Columns("PROCESS_ID"), false)
        Me.Relations.Add("FK_TBEMLP_POLL_INDEXING_STEPS_STEP_ID", Me.TBEMLP_POLL_STEPS.Columns("GUID"), Me.TBEMLP_POLL_INDEXING_STEPS.Columns("STEP_ID"), false)
    End Sub

    Public ReadOnly Property TBDD_EMAIL_ACCOUNT() As TBDD_EMAIL_ACCOUNTDataTable
        Get
            Return CType(Me.Tables("TBDD_EMAIL_ACCOUNT"), TBDD_EMAIL_ACCOUNTDataTable)
        End Get
    End Property

    Public ReadOnly Property TBEMLP_POLL_PROFILES() As TBEMLP_POLL_PROFILESDataTable
        Get
            Return CType(Me.Tables("TBEMLP_POLL_PROFILES"), TBEMLP_POLL_PROFILESDataTable)
        End Get
    End Property

    Public ReadOnly Property TBEMLP_POLL_PROCESS() As TBEMLP_POLL_PROCESSDataTable
        Get
            Return CType(Me.Tables("TBEMLP_POLL_PROCESS"), TBEMLP_POLL_PROCESSDataTable)
        End Get
    End Property

    Public ReadOnly Property TBEMLP_POLL_STEPS() As TBEMLP_POLL_STEPSDataTable
        Get
            Return CType(Me.Tables("TBEMLP_POLL_STEPS"), TBEMLP_POLL_STEPSDataTable)
        End Get
    End Property

    Public ReadOnly Property TBEMLP_POLL_INDEXING_STEPS() As TBEMLP_POLL_INDEXING_STEPSDataTable
        Get
            Return CType(Me.Tables("TBEMLP_POLL_INDEXING_STEPS"), TBEMLP_POLL_INDEXING_STEPSDataTable)
        End Get
    End Property

    Public ReadOnly Property TBEMLP_HISTORY() As TBEMLP_HISTORYDataTable
        Get
            Return CType(Me.Tables("TBEMLP_HISTORY"), TBEMLP_HISTORYDataTable)
        End Get
    End Property

    Public ReadOnly Property TBEMLP_CONFIG() As TBEMLP_CONFIGDataTable
        Get
            Return CType(Me.Tables("TBEMLP_CONFIG"), TBEMLP_CONFIGDataTable)
        End Get
    End Property

    '''<summary>
    '''Adds the columns named in spec ("NAME", type, "NAME", type, ...). The first, GUID, is the
    '''IDENTITY key: new rows count down from -1 until the insert reads the real value back.
    '''</summary>
    Private Shared Sub AddColumns(ByVal table As Global.System.Data.DataTable, ByVal ParamArray spec() As Object)
        For i As Integer = 0 To spec.Length - 1 Step 2
            table.Columns.Add(CStr(spec(i)), CType(spec(i + 1), Global.System.Type))
        Next
        Dim key As Global.System.Data.DataColumn = table.Columns("GUID")
        key.AutoIncrement = true
        key.AutoIncrementSeed = -1
        key.AutoIncrementStep = -1
        key.AllowDBNull = false
        table.PrimaryKey = New Global.System.Data.DataColumn() {key}
    End Sub

    '''<summary>The defaults of NOT NULL columns, as the schema gives them.</summary>
    Private Shared Sub SetDefaults(ByVal table As Global.System.Data.DataTable, ByVal ParamArray spec() As Object)
        For i As Integer = 0 To spec.Length - 1 Step 2
            table.Columns(CStr(spec(i))).DefaultValue = spec(i + 1)
        Next
    End Sub

    Public Class TBDD_EMAIL_ACCOUNTDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBDD_EMAIL_ACCOUNT")
            AddColumns(Me, "GUID", GetType(Integer), "NAME", GetType(String), "EMAIL_FROM", GetType(String), "EMAIL_SMTP", GetType(String),
                       "EMAIL_USER", GetType(String), "EMAIL_PW", GetType(String), "PORT", GetType(Integer), "ACTIVE", GetType(Boolean),
                       "ADDED_WHO", GetType(String), "ADDED_WHEN", GetType(Date), "CHANGED_WHO", GetType(String), "CHANGED_WHEN", GetType(Date),
                       "SSL_AUTH", GetType(Boolean), "AUTH_TYPE", GetType(String), "PORT_IN", GetType(Integer), "ARCHIVE_FOLDER", GetType(String))
            SetDefaults(Me, "ACTIVE", true, "SSL_AUTH", false)
        End Sub

        Public ReadOnly Property ADDED_WHOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.Columns("ADDED_WHO")
            End Get
        End Property
    End Class

    Public Class TBEMLP_POLL_PROFILESDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBEMLP_POLL_PROFILES")
            AddColumns(Me, "GUID", GetType(Integer), "PROFILE_NAME", GetType(String), "POLL_TYPE", GetType(String), "EMAIL_CONF_ID", GetType(Integer),
                       "COMMENT", GetType(String), "LAST_TICK", GetType(Date), "ACTIVE", GetType(Boolean), "SEQUENCE", GetType(Integer),
                       "ADDED_WHO", GetType(String), "ADDED_WHEN", GetType(Date), "CHANGED_WHO", GetType(String), "CHANGED_WHEN", GetType(Date))
            SetDefaults(Me, "ACTIVE", true)
        End Sub

        Public ReadOnly Property ADDED_WHOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.Columns("ADDED_WHO")
            End Get
        End Property
    End Class

    Public Class TBEMLP_POLL_PROCESSDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBEMLP_POLL_PROCESS")
            AddColumns(Me, "GUID", GetType(Integer), "PROCESS_NAME", GetType(String), "STEP_NAME", GetType(String), "PROFILE_ID", GetType(Integer),
                       "COPY_2_HDD", GetType(Boolean), "WM_IMPORT", GetType(Boolean), "WM_OBJEKTTYPE", GetType(String), "WM_VECTOR_LOG", GetType(String),
                       "WM_PATH", GetType(String), "WM_FILE_NAME", GetType(String), "WM_REFERENCE_INDEX", GetType(String), "PATH_EMAIL_TEMP", GetType(String),
                       "PATH_EMAIL_ERRORS", GetType(String), "DELETE_MAIL", GetType(Boolean), "COMMENT", GetType(String), "ACTIVE", GetType(Boolean),
                       "SEQUENCE", GetType(Integer), "ADDED_WHO", GetType(String), "ADDED_WHEN", GetType(Date), "CHANGED_WHO", GetType(String),
                       "CHANGED_WHEN", GetType(Date), "WM_IDX_BODY_TEXT", GetType(String), "WM_IDX_BODY_SUBSTR_LENGTH", GetType(Integer), "PATH_ORIGINAL", GetType(String))
            SetDefaults(Me, "COPY_2_HDD", false, "WM_IMPORT", false, "DELETE_MAIL", false, "ACTIVE", true, "WM_IDX_BODY_TEXT", "", "WM_IDX_BODY_SUBSTR_LENGTH", 0)
        End Sub

        Public ReadOnly Property ADDED_WHOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.Columns("ADDED_WHO")
            End Get
        End Property
    End Class

    Public Class TBEMLP_POLL_STEPSDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBEMLP_POLL_STEPS")
            AddColumns(Me, "GUID", GetType(Integer), "PROCESS_ID", GetType(Integer), "STEP_NAME", GetType(String), "KEYWORDS_BODY", GetType(String),
                       "COMMENT", GetType(String), "ACTIVE", GetType(Boolean), "ADDED_WHO", GetType(String), "ADDED_WHEN", GetType(Date),
                       "CHANGED_WHO", GetType(String), "CHANGED_WHEN", GetType(Date))
            SetDefaults(Me, "ACTIVE", true)
        End Sub

        Public ReadOnly Property ADDED_WHOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.Columns("ADDED_WHO")
            End Get
        End Property
    End Class

    Public Class TBEMLP_POLL_INDEXING_STEPSDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBEMLP_POLL_INDEXING_STEPS")
            AddColumns(Me, "GUID", GetType(Integer), "STEP_ID", GetType(Integer), "INDEXNAME", GetType(String), "INDEXVALUE", GetType(String),
                       "ACTIVE", GetType(Boolean), "USE_FOR_DIRECT_ANSWER", GetType(Boolean), "SEQUENCE", GetType(Integer), "ADDED_WHO", GetType(String),
                       "ADDED_WHEN", GetType(Date), "CHANGED_WHO", GetType(String), "CHANGED_WHEN", GetType(Date))
            SetDefaults(Me, "ACTIVE", true, "USE_FOR_DIRECT_ANSWER", false, "SEQUENCE", 0)
        End Sub
    End Class

    Public Class TBEMLP_HISTORYDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBEMLP_HISTORY")
            AddColumns(Me, "GUID", GetType(Integer), "WORK_PROCESS", GetType(String), "EMAIL_DATE", GetType(Date), "EMAIL_MSGID", GetType(String),
                       "EMAIL_SUBJECT", GetType(String), "EMAIL_BODY", GetType(String), "EMAIL_SUBSTRING1", GetType(String), "EMAIL_SUBSTRING2", GetType(String),
                       "COMMENT", GetType(String), "ADDED_WHO", GetType(String), "ADDED_WHEN", GetType(Date))
        End Sub
    End Class

    Public Class TBEMLP_CONFIGDataTable
        Inherits Global.System.Data.DataTable

        Public Sub New()
            MyBase.New("TBEMLP_CONFIG")
            AddColumns(Me, "GUID", GetType(Integer), "CHECK_INTERVALL_MINUTES", GetType(Integer), "LOG_ERRORS_ONLY", GetType(Boolean),
                       "ADDED_WHO", GetType(String), "ADDED_WHEN", GetType(Date), "CHANGED_WHO", GetType(String), "CHANGED_WHEN", GetType(Date))
            SetDefaults(Me, "CHECK_INTERVALL_MINUTES", 5, "LOG_ERRORS_ONLY", false)
        End Sub
    End Class
End Class
