Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports System.Reflection
Imports SelviRex.EMLProfiler
Imports SelviRex.Modules.Logging

''' <summary>
''' The service's own OnStart and OnStop, called as ServiceBase calls them, against the SQL Server
''' stand-in and the local mail servers (user serv1@profiler.test).
''' </summary>
Public Class MyServiceTests

    Private Shared ReadOnly SqlPort As String = If(Environment.GetEnvironmentVariable("EMLP_SQL_PORT"), "1433")
    Private Shared ReadOnly ConString As String = "Data Source=127.0.0.1," & SqlPort & ";Initial Catalog=DD_ECM;User ID=sa;Password=sa"

    Private Shared Function Settings() As ApplicationSettingsBase
        Dim oType = GetType(MyService).Assembly.GetType("SERV_EMAIL.My.MySettings")
        Return CType(oType.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
    End Function

    Private Shared Sub CallService(pService As MyService, pMethod As String, ParamArray pArgs As Object())
        GetType(MyService).GetMethod(pMethod, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(pService, pArgs)
    End Sub

    ''' <summary>Starts the service with the given connection string, runs the check, stops it; gives what it logged.</summary>
    Private Shared Function RunService(pConString As String, Optional pWhileRunning As Func(Of Boolean) = Nothing) As String
        Settings()("MyConnectionString") = pConString
        Dim oLogDir = Path.Combine(Path.GetDirectoryName(GetType(MyService).Assembly.Location), "Log")
        Directory.CreateDirectory(oLogDir)
        Dim oBefore = Directory.GetFiles(oLogDir).ToDictionary(Function(f) f, Function(f) New FileInfo(f).Length)
        Dim oService As New MyService
        CallService(oService, "OnStart", New Object() {New String() {}})
        If pWhileRunning IsNot Nothing Then
            Dim oUntil = Now.AddSeconds(60)
            While Not pWhileRunning() AndAlso Now < oUntil
                Threading.Thread.Sleep(500)
            End While
        End If
        CallService(oService, "OnStop")
        Return String.Join("", Directory.GetFiles(oLogDir).Select(Function(f)
                                                                     Dim oText = File.ReadAllText(f)
                                                                     Return If(oBefore.ContainsKey(f), oText.Substring(CInt(oBefore(f))), oText)
                                                                 End Function))
    End Function

    Private Shared Function Scalar(pSql As String, ParamArray pValues As Object()) As Object
        Using oConnection As New SqlConnection(ConString), oCommand As New SqlCommand(pSql, oConnection)
            For i = 0 To pValues.Length - 1
                oCommand.Parameters.AddWithValue("@p" & i, pValues(i))
            Next
            oConnection.Open()
            Return oCommand.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub AMailInTheInboxIsWorkedRightAfterStart()
        Dim oFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "servtest-" & Guid.NewGuid().ToString("N"))).FullName
        Dim oLogConfig As New LogConfig(LogConfig.PathType.Absolute, Path.Combine(oFolder, "Log"), Nothing, "Northwind Labs", "Test", 1)
        Dim oPassword = New clsEncryption("ENCRYPTION_KEY_PLACEHOLDER", oLogConfig).EncryptData("serv1pw")
        Dim oAccount = CInt(Scalar("INSERT INTO TBDD_EMAIL_ACCOUNT (NAME, EMAIL_FROM, EMAIL_SMTP, EMAIL_USER, EMAIL_PW, PORT, PORT_IN, AUTH_TYPE) VALUES (@p0, @p1, @p2, @p1, @p3, 587, 993, 'TLS'); SELECT SCOPE_IDENTITY();",
                                   "service test", "serv1@profiler.test", "127.0.0.1", oPassword))
        Dim oProfile = CInt(Scalar("INSERT INTO TBEMLP_POLL_PROFILES (PROFILE_NAME, POLL_TYPE, EMAIL_CONF_ID) VALUES ('service test', 'IMAP', @p0); SELECT SCOPE_IDENTITY();", oAccount))
        Dim oProcess = CInt(Scalar("INSERT INTO TBEMLP_POLL_PROCESS (PROCESS_NAME, STEP_NAME, PROFILE_ID, PATH_EMAIL_TEMP, PATH_EMAIL_ERRORS, DELETE_MAIL) VALUES ('Save Mail', 'Body', @p0, @p1, @p2, 1); SELECT SCOPE_IDENTITY();",
                                   oProfile, Path.Combine(oFolder, "temp"), Path.Combine(oFolder, "errors")))
        Dim oStep = CInt(Scalar("INSERT INTO TBEMLP_POLL_STEPS (PROCESS_ID, STEP_NAME, KEYWORDS_BODY) VALUES (@p0, 'Body', 'invoice'); SELECT SCOPE_IDENTITY();", oProcess))
        Dim oSubject = "service " & Guid.NewGuid().ToString("N")
        Try
            Using oSmtp As New SmtpClient("127.0.0.1", 587) With {.EnableSsl = True, .Credentials = New Net.NetworkCredential("serv2@profiler.test", "serv2pw")}
                oSmtp.Send("serv2@profiler.test", "serv1@profiler.test", oSubject, "Please find the invoice attached.")
            End Using
            Dim oDelivered = Now.AddSeconds(30)
            While Not New SelviRex.Modules.Messaging.Email(oLogConfig).FetchIMAPMessages("127.0.0.1", 993, "serv1@profiler.test", "serv1pw", "INBOX").Any(Function(m) m.Subject = oSubject) AndAlso Now < oDelivered
                Threading.Thread.Sleep(250)
            End While
            Settings()("EmailAccountID") = oAccount
            Dim oLog = RunService(ConString, Function() CInt(Scalar("SELECT COUNT(*) FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", oSubject)) = 1)

            Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", oSubject)))
            Assert.Contains(Directory.GetFiles(Path.Combine(oFolder, "temp"), "*.eml"), Function(f) File.ReadAllText(f).Contains(oSubject))
            Assert.Contains("## Service started", oLog)
            Assert.Contains("## Service was stopped manually. ##", oLog)
            Dim oInbox As ArrayList = New SelviRex.Modules.Messaging.Email(oLogConfig).IMAP_COLLECT("INBOX", "127.0.0.1", 993, "serv1@profiler.test", "serv1pw")
            Assert.DoesNotContain(oSubject, oInbox.Cast(Of Independentsoft.Email.Mime.Message).Select(Function(m) m.Subject))
        Finally
            Scalar("DELETE FROM TBEMLP_HISTORY WHERE EMAIL_SUBJECT = @p0", oSubject)
            Scalar("DELETE FROM TBEMLP_POLL_STEPS WHERE GUID = @p0", oStep)
            Scalar("DELETE FROM TBEMLP_POLL_PROCESS WHERE GUID = @p0", oProcess)
            Scalar("DELETE FROM TBEMLP_POLL_PROFILES WHERE GUID = @p0", oProfile)
            Scalar("DELETE FROM TBDD_EMAIL_ACCOUNT WHERE GUID = @p0", oAccount)
        End Try
    End Sub

    <Fact>
    Public Sub WithoutAUsableDatabaseTheServiceLogsAWarningAndIdles()
        Dim oLog = RunService("")
        Assert.Contains("NO CONNECTIONSTRING CONFIGURED.", oLog)
        Assert.Contains("## Service was stopped manually. ##", oLog)

        oLog = RunService("Data Source=127.0.0.1,1;Initial Catalog=DD_ECM;User ID=sa;Password=sa;Connect Timeout=3")
        Assert.Contains("ATTENTION: No Connection was established!", oLog)
        Assert.DoesNotContain("active profile", oLog)
    End Sub

End Class
