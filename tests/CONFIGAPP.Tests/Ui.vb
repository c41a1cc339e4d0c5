Imports System.Data.SqlClient
Imports System.Reflection
Imports CONFIG_APP

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs frmMain as a user would: shown (Load included), its handlers called, the message boxes it
''' shows read and answered (Yes, else OK) as they come.
''' </summary>
Friend Module Ui
    Public ReadOnly Port As String = If(Environment.GetEnvironmentVariable("EMLP_SQL_PORT"), "1433")
    Public ReadOnly ConString As String = $"Server=127.0.0.1,{Port};Database=DD_ECM;User Id=sa;Password=sa"
    ''' <summary>The texts of the message boxes shown since the form was opened, in order.</summary>
    Public ReadOnly Boxes As New List(Of String)
    <ThreadStatic> Private _closer As Timer

    Function Sql(query As String, ParamArray values() As Object) As DataTable
        Using con As New SqlConnection(ConString), cmd As New SqlCommand(query, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim table As New DataTable()
            con.Open()
            table.Load(cmd.ExecuteReader())
            Return table
        End Using
    End Function

    Function Open(Optional connection As String = Nothing) As frmMain
        Directory.CreateDirectory(Path.GetTempPath())
        Global.CONFIG_APP.My.MySettings.Default.MyConnectionString = If(connection, ConString)
        Boxes.Clear()
        If _closer Is Nothing Then
            _closer = New Timer() With {.Interval = 100}
            AddHandler _closer.Tick, AddressOf AnswerBoxes
            _closer.Start()
        End If
        Dim form As New frmMain()
        form.Show()
        Pump(300)
        Return form
    End Function

    ''' <summary>The file that the next open-file dialog opens (typed into it, then Open).</summary>
    Public FileToOpen As String

    Private Sub AnswerBoxes(sender As Object, e As EventArgs)
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = "Open")
        If dialog IsNot Nothing AndAlso FileToOpen IsNot Nothing Then
            Dim controls = Descendants(dialog)
            controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown AndAlso c.GetType() Is GetType(ComboBox)).Text = FileToOpen
            FileToOpen = Nothing
            controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
        End If
        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
            Dim fields = box.GetType()
            Boxes.Add(CStr(fields.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            Dim buttons = CType(fields.GetField("msgbox_buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box), MessageBoxButtons)
            box.DialogResult = If(buttons = MessageBoxButtons.YesNo, DialogResult.Yes, DialogResult.OK)
        Next
    End Sub

    Private Function Descendants(parent As Control) As List(Of Control)
        Dim all As New List(Of Control)
        For Each child As Control In parent.Controls
            all.Add(child)
            all.AddRange(Descendants(child))
        Next
        Return all
    End Function

    Sub Pump(milliseconds As Integer)
        Dim until = Now.AddMilliseconds(milliseconds)
        While Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>Pumps until condition holds (True) or the time is up (False).</summary>
    Function WaitFor(condition As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until = Now.AddSeconds(seconds)
        While Now < until
            If condition() Then Return True
            Pump(50)
        End While
        Return condition()
    End Function

    ''' <summary>Calls one of frmMain's event handlers by name, as its control would.</summary>
    Sub Handle(form As frmMain, handler As String)
        form.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {Nothing, EventArgs.Empty})
        Pump(200)
    End Sub

    Function Field(Of T)(form As frmMain, name As String) As T
        Return CType(form.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static).GetValue(form), T)
    End Function

    ''' <summary>Selects the row of source whose GUID is id, as a click in its grid would.</summary>
    Sub SelectRow(source As BindingSource, id As Integer)
        For i As Integer = 0 To source.Count - 1
            If CInt(CType(source(i), DataRowView)("GUID")) = id Then source.Position = i
        Next
        Pump(200)
    End Sub

    ''' <summary>A mailbox account (password encrypted as the program does), its GUID.</summary>
    Function NewAccount(user As String, Optional authType As String = "SSL", Optional port As Integer = 465, Optional portIn As Integer = 993) As Integer
        Dim log As New SelviRex.Modules.Logging.LogConfig(SelviRex.Modules.Logging.LogConfig.PathType.CustomPath, Path.Combine(Path.GetTempPath(), "log"), Nothing, "Northwind Labs", "CONFIGAPP.Tests", 1)
        Dim pw As String = New SelviRex.EMLProfiler.clsEncryption("ENCRYPTION_KEY_PLACEHOLDER", log).EncryptData(user & "pw")
        Return CInt(Sql("INSERT INTO TBDD_EMAIL_ACCOUNT (NAME, EMAIL_FROM, EMAIL_SMTP, EMAIL_USER, EMAIL_PW, PORT, ACTIVE, AUTH_TYPE, PORT_IN) " &
                        "VALUES (@p0, @p1, '127.0.0.1', @p1, @p2, @p3, 1, @p4, @p5); SELECT SCOPE_IDENTITY()",
                        "test " & Guid.NewGuid().ToString("N"), user & "@profiler.test", pw, port, authType, portIn).Rows(0)(0))
    End Function

    ''' <summary>An active profile of the account with one process (saving each mail into folder), one
    ''' working step without keywords and one indexing step; the profile's GUID.</summary>
    Function NewProfile(account As Integer, folder As String, Optional deleteMail As Boolean = False) As Integer
        Dim profile = CInt(Sql("INSERT INTO TBEMLP_POLL_PROFILES (PROFILE_NAME, POLL_TYPE, EMAIL_CONF_ID, ACTIVE) VALUES (@p0, 'IMAP', @p1, 1); SELECT SCOPE_IDENTITY()",
                               "test " & Guid.NewGuid().ToString("N"), account).Rows(0)(0))
        Dim process = CInt(Sql("INSERT INTO TBEMLP_POLL_PROCESS (PROCESS_NAME, STEP_NAME, PROFILE_ID, PATH_EMAIL_TEMP, PATH_EMAIL_ERRORS, DELETE_MAIL, ACTIVE) " &
                               "VALUES ('ProcessManager', 'Download Mail', @p0, @p1, @p1, @p2, 1); SELECT SCOPE_IDENTITY()", profile, folder, deleteMail).Rows(0)(0))
        Dim [step] = CInt(Sql("INSERT INTO TBEMLP_POLL_STEPS (PROCESS_ID, STEP_NAME, ACTIVE) VALUES (@p0, 'all mails', 1); SELECT SCOPE_IDENTITY()", process).Rows(0)(0))
        Sql("INSERT INTO TBEMLP_POLL_INDEXING_STEPS (STEP_ID, INDEXNAME, INDEXVALUE, ACTIVE, SEQUENCE) VALUES (@p0, 'Subject', 'x', 1, 0)", [step])
        Return profile
    End Function

    Sub Remove(profile As Integer, account As Integer)
        Sql("DELETE FROM TBEMLP_POLL_PROFILES WHERE GUID = @p0; DELETE FROM TBDD_EMAIL_ACCOUNT WHERE GUID = @p1", profile, account)
    End Sub
End Module
