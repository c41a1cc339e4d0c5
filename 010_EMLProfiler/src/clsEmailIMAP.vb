Imports Independentsoft.Email.Mime
Imports SelviRex.Modules.Logging

''' <summary>
''' The mailbox of an e-mail account (TBDD_EMAIL_ACCOUNT): its inbound login, read the way the
''' config program's IMAP test reads it (host EMAIL_SMTP, port PORT_IN, EMAIL_USER, EMAIL_PW
''' decrypted), and its mails through clsEmail.
''' </summary>
Public Class clsEmailIMAP
    ''' <summary>
    ''' The key the config program encrypts the account passwords with.
    ''' </summary>
    Friend Const PASSWORD_KEY As String = "ENCRYPTION_KEY_PLACEHOLDER"

    Private ReadOnly _logger As Logger
    Private ReadOnly _logConfig As LogConfig
    Private ReadOnly _conString As String
    Private ReadOnly _email As clsEmail
    Public Server As String
    Public Port As Integer
    Public User As String
    Private _password As String

    Public Sub New(LogConfig As LogConfig, conString As String)
        _logConfig = LogConfig
        _logger = LogConfig.GetLogger()
        _conString = conString
        _email = New clsEmail(LogConfig)
    End Sub

    ''' <summary>
    ''' Reads the account's login; False when the account is missing.
    ''' </summary>
    Public Function LoadAccount(accountId As Integer) As Boolean
        Dim dt As DataTable = New clsDatabase(_logConfig, _conString).Return_Datatable("SELECT * FROM TBDD_EMAIL_ACCOUNT WHERE GUID = @p0", accountId)
        If dt Is Nothing OrElse dt.Rows.Count <> 1 Then
            _logger.Warn("E-mail account {0} not found", accountId)
            Return False
        End If
        Dim row As DataRow = dt.Rows(0)
        Server = row("EMAIL_SMTP").ToString()
        Port = CInt(row("PORT_IN"))
        User = row("EMAIL_USER").ToString()
        _password = New clsEncryption(PASSWORD_KEY, _logConfig).DecryptData(row("EMAIL_PW").ToString())
        Return True
    End Function

    Public Function Collect(pollType As String) As List(Of Message)
        Return _email.Collect(pollType, Server, Port, User, _password)
    End Function

    Public Function Delete(pollType As String, messageId As String) As Boolean
        Return _email.Delete(pollType, messageId, Server, Port, User, _password)
    End Function
End Class
