Imports System.IO
Imports System.Text.RegularExpressions
Imports Independentsoft.Email.Mime
Imports SelviRex.Modules.Language
Imports SelviRex.Modules.Logging

''' <summary>
''' The work on one mail: its body is cleaned by the two TBDD_FUNCTION_REGEX patterns (as the config
''' program's regex test does), then each active process of the profile (SEQUENCE order) applies
''' when one of its active working steps matches the cleaned body. An applied process saves the
''' mail (or its attachments), copies the original, imports into windream and writes the history;
''' a process that fails saves the mail into its error path.
''' </summary>
Public Class clsWorkEmail
    ' The longest name a saved mail or attachment gets: it fits a file name on Windows and Linux.
    Private Const MaxNameLength As Integer = 80
    Private ReadOnly _logConfig As LogConfig
    Private ReadOnly _logger As Logger
    Private ReadOnly _conString As String
    ' The Firebird settings are kept as given: nothing here reads a Firebird database.
    Private ReadOnly _fbDataSource, _fbDatabase, _fbUser, _fbPw As String
    Private ReadOnly _useWM As Boolean
    Private ReadOnly _emailAccountId As Integer
    Private ReadOnly _files As SelviRex.Modules.Filesystem.File
    Private _database As clsDatabase
    Private _regexes As String()
    Private _windream As clsWindream_allgemein

    Public Sub New(LogConfig As LogConfig, conString As String, fbDataSource As String, fbDatabase As String, fbUser As String, fbPw As String, useWM As Boolean, emailAccountId As Integer)
        _logConfig = LogConfig
        _logger = LogConfig.GetLogger()
        _conString = conString
        _fbDataSource = fbDataSource
        _fbDatabase = fbDatabase
        _fbUser = fbUser
        _fbPw = fbPw
        _useWM = useWM
        _emailAccountId = emailAccountId
        _files = New SelviRex.Modules.Filesystem.File(LogConfig)
    End Sub

    ''' <summary>
    ''' Works a mail through the profile's processes. emlFile is the mail as a file (Nothing for a
    ''' mailbox mail: it is written to a temp file once a process applies); mailbox (Nothing for a
    ''' local file) deletes the mail when an applied process says DELETE_MAIL and none failed.
    ''' </summary>
    Public Sub Work(profile As DataRow, mail As Message, emlFile As String, mailbox As clsEmailIMAP)
        If _database Is Nothing Then
            _database = New clsDatabase(_logConfig, _conString)
            Dim dt As DataTable = _database.Return_Datatable("SELECT FUNCTION_NAME, REGEX FROM TBDD_FUNCTION_REGEX WHERE UPPER(FUNCTION_NAME) IN (UPPER(@p0), UPPER(@p1))",
                                                             "EMAIL_PROFILER - RemoveHTMLText", "EMAIL_PROFILER - RemoveHTMLText1")
            _regexes = {RegexOf(dt, "EMAIL_PROFILER - RemoveHTMLText"), RegexOf(dt, "EMAIL_PROFILER - RemoveHTMLText1")}
        End If

        Dim messageId As String = If(mail.MessageID, "")
        Dim subject As String = If(mail.Subject, "")
        If messageId <> "" Then
            Dim worked As DataTable = _database.Return_Datatable("SELECT COUNT(*) FROM TBEMLP_HISTORY WHERE EMAIL_MSGID = @p0", messageId)
            If worked Is Nothing OrElse CInt(worked.Rows(0)(0)) > 0 Then
                _logger.Debug("Mail [{0}] {1} is already in the history", subject, messageId)
                Exit Sub
            End If
        End If
        _logger.Info("Working on mail [{0}] {1}", subject, messageId)

        Dim body As String = CleanBody(BodyText(mail))
        Dim mailName As String = CleanFileName(subject & ".eml", "mail.eml")

        Dim processes As DataTable = _database.Return_Datatable("SELECT * FROM TBEMLP_POLL_PROCESS WHERE PROFILE_ID = @p0 AND ACTIVE = 1 ORDER BY SEQUENCE", profile("GUID"))
        If processes Is Nothing Then Exit Sub
        Dim deleteMail, failed As Boolean
        For Each process As DataRow In processes.Rows
            Dim stepRow As DataRow = MatchingStep(process, body)
            If stepRow Is Nothing Then
                _logger.Debug("No working step of process [{0}] matches mail [{1}]", process("PROCESS_NAME"), subject)
                Continue For
            End If
            Try
                If emlFile Is Nothing Then
                    emlFile = Path.Combine(Path.GetTempPath(), "EMLP_" & Guid.NewGuid().ToString("N") & ".eml")
                    ClassCurrent.TEMP_FILES.Add(emlFile)
                    mail.Save(emlFile)
                End If
                WorkProcess(process, stepRow, mail, emlFile, mailName, body)
                deleteMail = deleteMail OrElse IsTrue(process("DELETE_MAIL"))
            Catch ex As Exception
                failed = True
                _logger.Error(ex, String.Format("Error in process [{0}] on mail [{1}] {2}:", process("PROCESS_NAME"), subject, messageId))
                Try
                    _logger.Warn("Mail saved into the error path as [{0}]", CopyInto(emlFile, process("PATH_EMAIL_ERRORS").ToString(), mailName))
                Catch ex2 As Exception
                    _logger.Error(ex2, "The mail could not be saved into the error path:")
                End Try
            End Try
        Next

        If deleteMail AndAlso Not failed AndAlso mailbox IsNot Nothing Then
            If mailbox.Delete(profile("POLL_TYPE").ToString(), messageId) Then
                _logger.Info("Mail [{0}] deleted from the mailbox", subject)
            Else
                _logger.Warn("Mail [{0}] could not be deleted from the mailbox", subject)
            End If
        End If
    End Sub

    Private Sub WorkProcess(process As DataRow, stepRow As DataRow, mail As Message, emlFile As String, mailName As String, body As String)
        Dim processName As String = process("PROCESS_NAME").ToString()
        _logger.Info("Process [{0}] applies (step [{1}])", processName, stepRow("STEP_NAME"))
        Dim tempPath As String = process("PATH_EMAIL_TEMP").ToString()
        Dim saved As New List(Of String)
        If processName = "Attachment Sniffer" OrElse processName = "ZugFeRD-Parser" Then
            Directory.CreateDirectory(tempPath)
            For Each attachment As Attachment In mail.GetAttachments()
                Dim target As String = _files.GetVersionedFilename(_files.GetCleanPath(Path.Combine(tempPath, CleanFileName(attachment.GetFileName(), "attachment"))))
                attachment.Save(target)
                saved.Add(target)
            Next
        Else
            saved.Add(CopyInto(emlFile, tempPath, mailName))
        End If
        If IsTrue(process("COPY_2_HDD")) Then CopyInto(emlFile, process("PATH_ORIGINAL").ToString(), mailName)
        If IsTrue(process("WM_IMPORT")) AndAlso _useWM Then ImportWindream(process, stepRow, saved, emlFile, body)

        If Not _database.Execute_non_Query("INSERT INTO TBEMLP_HISTORY (WORK_PROCESS, EMAIL_DATE, EMAIL_MSGID, EMAIL_SUBJECT, EMAIL_BODY) VALUES (@p0, @p1, @p2, @p3, @p4)",
                                           False, processName, mail.Date, If(mail.MessageID, ""), If(mail.Subject, ""), body) Then
            Throw New Exception("The history row could not be written")
        End If
    End Sub

    ''' <summary>
    ''' Imports the saved files with the step's active indexing steps (SEQUENCE order) and the start
    ''' of the cleaned body as index values; the mail's own file gets the name WM_FILE_NAME.
    ''' </summary>
    Private Sub ImportWindream(process As DataRow, stepRow As DataRow, saved As List(Of String), emlFile As String, body As String)
        If _windream Is Nothing Then _windream = New clsWindream_allgemein(_logConfig)
        Dim names As New List(Of String), values As New List(Of String)
        For Each index As DataRow In _database.Return_Datatable("SELECT INDEXNAME, INDEXVALUE FROM TBEMLP_POLL_INDEXING_STEPS WHERE STEP_ID = @p0 AND ACTIVE = 1 ORDER BY SEQUENCE", stepRow("GUID")).Rows
            names.Add(index("INDEXNAME").ToString())
            values.Add(index("INDEXVALUE").ToString())
        Next
        Dim bodyIndex As String = process("WM_IDX_BODY_TEXT").ToString()
        If bodyIndex <> "" Then
            Dim length As Integer = CInt(Val(process("WM_IDX_BODY_SUBSTR_LENGTH").ToString()))
            names.Add(bodyIndex)
            values.Add(If(length > 0 AndAlso body.Length > length, body.Substring(0, length), body))
        End If
        Dim fileName As String = process("WM_FILE_NAME").ToString()
        For Each file As String In saved
            Dim name As String = Path.GetFileName(file)
            If fileName <> "" AndAlso Path.GetExtension(file) = ".eml" Then name = If(Path.HasExtension(fileName), fileName, fileName & ".eml")
            If _windream.Import(file, process("WM_OBJEKTTYPE").ToString(), process("WM_PATH").ToString(), name, names, values) Is Nothing Then
                Throw New Exception("windream import failed for " & file)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The first active step (in GUID order) of which one keyword of KEYWORDS_BODY (";"-separated)
    ''' is in the body, ignoring case; a step without keywords matches every mail.
    ''' </summary>
    Private Function MatchingStep(process As DataRow, body As String) As DataRow
        For Each stepRow As DataRow In _database.Return_Datatable("SELECT * FROM TBEMLP_POLL_STEPS WHERE PROCESS_ID = @p0 AND ACTIVE = 1 ORDER BY GUID", process("GUID")).Rows
            Dim keywords = stepRow("KEYWORDS_BODY").ToString().Split(";"c).Select(Function(k) k.Trim()).Where(Function(k) k <> "").ToList()
            If keywords.Count = 0 OrElse keywords.Any(Function(k) body.IndexOf(k, StringComparison.OrdinalIgnoreCase) >= 0) Then Return stepRow
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Removes every match of each pattern the way the config program's regex test does: matches
    ''' found in a pass's input are removed by String.Replace from its output.
    ''' </summary>
    Private Function CleanBody(text As String) As String
        For Each pattern As String In _regexes
            If String.IsNullOrEmpty(pattern) Then Continue For
            Dim result As String = text
            Dim match As Match = New Regex(pattern, RegexOptions.IgnoreCase).Match(text)
            While match.Success
                If match.Value <> "" Then result = result.Replace(match.Value, "")
                match = match.NextMatch()
            End While
            text = result
        Next
        Return text
    End Function

    ''' <summary>
    ''' The HTML text of the mail, else its plain text.
    ''' </summary>
    Private Shared Function BodyText(mail As Message) As String
        Dim plain As String = Nothing
        For Each part As BodyPart In mail.BodyParts
            If part.ContentType Is Nothing OrElse LCase(part.ContentType.Type) <> "text" Then Continue For
            If LCase(part.ContentType.SubType) = "html" Then Return part.Body
            If plain Is Nothing Then plain = part.Body
        Next
        Return If(plain, "")
    End Function

    ''' <summary>
    ''' The name cleaned as Utils.RemoveInvalidCharacters cleans it, so that it stays one file inside
    ''' the folder it is joined to; the fallback when nothing is left of it; shortened to
    ''' MaxNameLength characters with its extension kept.
    ''' </summary>
    Private Shared Function CleanFileName(name As String, fallback As String) As String
        name = Utils.RemoveInvalidCharacters(If(name, ""))
        If Path.GetFileNameWithoutExtension(name).Trim("."c, " "c) = "" Then name = fallback
        Dim extension As String = Path.GetExtension(name)
        If extension.Length >= MaxNameLength Then extension = ""
        If name.Length > MaxNameLength Then name = name.Substring(0, MaxNameLength - extension.Length).TrimEnd() & extension
        Return name
    End Function

    Private Function CopyInto(file As String, folder As String, name As String) As String
        Directory.CreateDirectory(folder)
        Dim target As String = _files.GetVersionedFilename(_files.GetCleanPath(Path.Combine(folder, name)))
        IO.File.Copy(file, target)
        Return target
    End Function

    Private Shared Function RegexOf(dt As DataTable, functionName As String) As String
        If dt Is Nothing Then Return Nothing
        For Each row As DataRow In dt.Rows
            If UCase(row("FUNCTION_NAME").ToString()) = UCase(functionName) Then Return row("REGEX").ToString()
        Next
        Return Nothing
    End Function

    Private Shared Function IsTrue(value As Object) As Boolean
        Return Not IsDBNull(value) AndAlso CBool(value)
    End Function
End Class
