Imports Independentsoft.Email.Mime
Imports SelviRex.Modules.Logging
Imports SelviRex.Modules.Messaging

''' <summary>
''' Mailbox access through Messaging's Email, by the profile's poll type ("IMAP", else POP3).
''' </summary>
Public Class clsEmail
    Private ReadOnly _logger As Logger
    Private ReadOnly _email As Email

    Public Sub New(LogConfig As LogConfig)
        _logger = LogConfig.GetLogger()
        _email = New Email(LogConfig)
    End Sub

    ''' <summary>
    ''' The mails of the inbox, or Nothing when the mailbox can't be read.
    ''' </summary>
    Public Function Collect(pollType As String, server As String, port As Integer, user As String, password As String) As List(Of Message)
        Dim mails As ArrayList
        If UCase(pollType) = "IMAP" Then
            mails = _email.IMAP_COLLECT("Inbox", server, port, user, password)
        Else
            mails = _email.POP3_COLLECT(server, port, user, password)
        End If
        If mails Is Nothing Then Return Nothing
        _logger.Debug("{0} mails collected by {1} from {2}", mails.Count, pollType, user)
        Return mails.Cast(Of Message).ToList()
    End Function

    ''' <summary>
    ''' Deletes the mail with the Message-ID from the mailbox; True when done.
    ''' </summary>
    Public Function Delete(pollType As String, messageId As String, server As String, port As Integer, user As String, password As String) As Boolean
        Return _email.DELETE_EMAIL(pollType, messageId, server, port, user, password) = True
    End Function
End Class
