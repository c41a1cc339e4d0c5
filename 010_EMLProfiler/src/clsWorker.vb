Imports Independentsoft.Email.Mime
Imports SelviRex.Modules.Logging

''' <summary>
''' One run over the active profiles (in SEQUENCE order) of an e-mail account, or over the one
''' profile given when its id isn't 0: collects each profile's mails by its POLL_TYPE (or takes the
''' given .eml file as the one mail), works each through clsWorkEmail and sets the profile's
''' LAST_TICK after its run.
''' </summary>
Public Class clsWorker
    Private ReadOnly _logConfig As LogConfig
    Private ReadOnly _logger As Logger
    Private ReadOnly _conString As String
    Private ReadOnly _profileId As Integer
    Private ReadOnly _emailAccountId As Integer
    Private ReadOnly _clientName As String
    Private ReadOnly _localEmailFile As String
    Private ReadOnly _workEmail As clsWorkEmail

    Public Sub New(LogConfig As LogConfig, conString As String, profileId As Integer, fbDataSource As String, fbDatabase As String, fbUser As String, fbPw As String,
                   useWM As Boolean, emailAccountId As Integer, clientName As String, Optional localEmailFile As String = "")
        _logConfig = LogConfig
        _logger = LogConfig.GetLogger()
        _conString = conString
        _profileId = profileId
        _emailAccountId = emailAccountId
        _clientName = clientName
        _localEmailFile = localEmailFile
        _workEmail = New clsWorkEmail(LogConfig, conString, fbDataSource, fbDatabase, fbUser, fbPw, useWM, emailAccountId)
    End Sub

    Public Sub Start_WorkingProfiles(workLocalFile As Boolean)
        Try
            ' Temp files of an earlier run that nobody deleted.
            For Each file As String In ClassCurrent.TEMP_FILES
                If IO.File.Exists(file) Then IO.File.Delete(file)
            Next
            ClassCurrent.TEMP_FILES.Clear()

            Dim database As New clsDatabase(_logConfig, _conString)
            If database.Init(_conString) = False Then Exit Sub
            Dim profiles As DataTable
            If _profileId = 0 Then
                profiles = database.Return_Datatable("SELECT * FROM TBEMLP_POLL_PROFILES WHERE ACTIVE = 1 AND EMAIL_CONF_ID = @p0 ORDER BY SEQUENCE", _emailAccountId)
            Else
                profiles = database.Return_Datatable("SELECT * FROM TBEMLP_POLL_PROFILES WHERE ACTIVE = 1 AND EMAIL_CONF_ID = @p0 AND GUID = @p1 ORDER BY SEQUENCE", _emailAccountId, _profileId)
            End If
            If profiles Is Nothing Then Exit Sub
            _logger.Info("[{0}] {1} active profile(s) for e-mail account {2}", _clientName, profiles.Rows.Count, _emailAccountId)

            Dim mailbox As New clsEmailIMAP(_logConfig, _conString)
            If Not workLocalFile AndAlso profiles.Rows.Count > 0 AndAlso Not mailbox.LoadAccount(_emailAccountId) Then Exit Sub

            For Each profile As DataRow In profiles.Rows
                _logger.Info("Working on profile [{0}]", profile("PROFILE_NAME"))
                If workLocalFile Then
                    _workEmail.Work(profile, New Message(_localEmailFile), _localEmailFile, Nothing)
                Else
                    Dim mails As List(Of Message) = mailbox.Collect(profile("POLL_TYPE").ToString())
                    If mails Is Nothing Then
                        _logger.Warn("The mailbox of profile [{0}] could not be read", profile("PROFILE_NAME"))
                    Else
                        For Each mail As Message In mails
                            _workEmail.Work(profile, mail, Nothing, mailbox)
                        Next
                    End If
                End If
                database.Execute_non_Query("UPDATE TBEMLP_POLL_PROFILES SET LAST_TICK = @p0 WHERE GUID = @p1", False, Now, profile("GUID"))
            Next
        Catch ex As Exception
            _logger.Error(ex, "Error in Start_WorkingProfiles:")
        End Try
    End Sub
End Class
