' Scans a chosen folder of .eml mail files and extracts their PDF, Excel, Word and PowerPoint
' attachments into a temp folder, skipping any attachment already recorded in the database. Both
' folders are picked with the toolbar buttons, stored in the application settings and shown as bar
' captions, and the extraction reads its paths back from those captions. Form load must run first,
' since it creates the logger and the database connection that the extraction uses. Each
' attachment is named from the message ID and a cleaned file name, checked to stay inside the temp
' folder, and looked up by that name before it is written.
Imports System.IO
Imports SelviRex.Modules.Logging
Imports SelviRex.Modules.Database
Imports NLog
Imports System.Text.RegularExpressions
Imports Independentsoft.Email
Imports Independentsoft.Email.Mime
Imports System.Text
Imports System.Runtime.CompilerServices

Public Class Form1

    Dim Logger As SelviRex.Modules.Logging.Logger
    ''' <summary>
    ''' Shared, so the logging configuration belongs to the class, while Logger is the per-form
    ''' logger taken from it.
    ''' </summary>
    Shared MyLogger As SelviRex.Modules.Logging.LogConfig

    ''' <summary>
    ''' Stays Nothing when no connection string is configured, because Form_Load exits before
    ''' creating it.
    ''' </summary>
    Dim MyDatabase As MSSQLServer

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            MyLogger = New LogConfig(LogConfig.PathType.AppDataRoaming, IO.Path.Combine(My.Application.Info.DirectoryPath, "Log"), Nothing, My.Application.Info.CompanyName, My.Application.Info.ProductName, 90)
            Logger = MyLogger.GetLogger()

            'debug
            MyLogger.Debug = True

            'Check if Databaseconnection is configured
            If My.Settings.DD_ECM_CONSTRING = String.Empty Then
                ' Returning here also leaves both path captions unset, so the stored folders are
                ' not shown until they are chosen again.
                MsgBox("No Databaseconnection configured. (First Start or Appdata not accessible)" & vbNewLine & "Basic-Config will be loaded.", MsgBoxStyle.Information)
                Exit Sub
            End If

            'Initializing Database
            MyDatabase = New MSSQLServer(MyLogger, My.Settings.DD_ECM_CONSTRING, 120)

            ' Restores the folders saved by the toolbar buttons, which the extraction later reads
            ' from these captions.
            bsitemppath.Caption = My.Settings.Temppath
            bsifolderbrowser.Caption = My.Settings.CURR_CHECK_PATH

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error in FormLoad")
        End Try

    End Sub

    Private Sub BarButtonItem1_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem1.ItemClick

        ' Shares one dialog with the temp-folder button; the choice is saved at once, so it
        ' survives a restart.
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            bsifolderbrowser.Caption = FolderBrowserDialog1.SelectedPath
            My.Settings.CURR_CHECK_PATH = bsifolderbrowser.Caption
            My.Settings.Save()
        End If

    End Sub

    Private Sub BarButtonItem3_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem3.ItemClick

        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            bsitemppath.Caption = FolderBrowserDialog1.SelectedPath
            My.Settings.Temppath = FolderBrowserDialog1.SelectedPath
            My.Settings.Save()
        End If

    End Sub

    Private Sub BarButtonItem2_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles BarButtonItem2.ItemClick

        ' Clears the previous run's output so the list shows only this scan, including skipped
        ' files.
        ListBox1.Items.Clear()

        Dim MyDirectory As New DirectoryInfo(bsifolderbrowser.Caption)
        ' Takes only the top level of the folder; subfolders are not searched.
        Dim filearray As FileInfo() = MyDirectory.GetFiles()
        Dim oAttachmentFileString As String = Nothing

        For Each ofile As FileInfo In filearray

            ' The per-file Try logs a failure, such as an unreadable message, and moves on to the
            ' next file.
            Try
                ' Case-sensitive suffix test, so a file ending in "EML" is listed as a wrong
                ' extension.
                If Not ofile.Name.EndsWith("eml") Then
                    ListBox1.Items.Add(String.Format("Wrong file extension {0}", ofile.Name))
                    Continue For
                End If

                Dim MyMsg As New Independentsoft.Email.Mime.Message(ofile.FullName)

                Dim mID As String = MyMsg.MessageID
                ' Strips the angle brackets so the ID can serve as a file-name prefix, e.g.
                ' "<abc@host>" becomes "abc@host".
                mID = mID.Replace(">", "").Replace("<", "")

                ListBox1.Items.Add(String.Format("Working on email from: {0}...Subject: {1}", MyMsg.From.EmailAddress, MyMsg.Subject))

                For Each oAttachment As Independentsoft.Email.Mime.Attachment In MyMsg.GetAttachments

                    ' Lower-cased once so the suffix checks below ignore case.
                    Dim attname As String = oAttachment.GetFileName().ToLower()

                    Dim bisvalidattachment As Boolean = False

                    ' Only the name's ending is compared, without the dot, so a name ending in any
                    ' of these seven strings passes.
                    If attname.EndsWith("pdf") Then
                        bisvalidattachment = True
                    ElseIf attname.EndsWith("xls") Then
                        bisvalidattachment = True
                    ElseIf attname.EndsWith("xlsx") Then
                        bisvalidattachment = True
                    ElseIf attname.EndsWith("doc") Then
                        bisvalidattachment = True
                    ElseIf attname.EndsWith("docx") Then
                        bisvalidattachment = True
                    ElseIf attname.EndsWith("ppt") Then
                        bisvalidattachment = True
                    ElseIf attname.EndsWith("pptx") Then
                        bisvalidattachment = True
                    End If

                    If bisvalidattachment = False Then
                        Logger.Info(String.Format("Invalid FileExtension [{0}]", attname))
                        Continue For
                    End If

                    Dim strWorking As String = String.Format("  Working on Attachment [{0}]", oAttachment.GetFileName())

                    Logger.Info(strWorking)

                    ListBox1.Items.Add(strWorking)

                    Try
                        Dim oFilename As String = oAttachment.GetFileName()
                        ' Removes characters that are not word characters, dots, @ or hyphens,
                        ' e.g. "Report (1).pdf" becomes "Report1.pdf".
                        oFilename = CleanInput(oFilename)
                        Logger.Debug(String.Format("oFilename [{0}]", oFilename))

                        ' A name made only of stripped characters, or a cleaning error, yields an
                        ' empty string; the raw name is then used instead.
                        If oFilename = String.Empty Then
                            oFilename = oAttachment.GetFileName()
                        End If

                        ' The tilde joins the ID and name, e.g. "abc@host~Report1.pdf"; this exact
                        ' string is both the saved file name and the database key.
                        Dim oFilename_complete As String = String.Format("{0}~{1}", mID, oFilename)
                        oAttachmentFileString = System.IO.Path.Combine(bsitemppath.Caption, oFilename_complete)

                        Logger.Debug(String.Format("oAttachmentFileString [{0}]", oAttachmentFileString))

                        ' Needed because the raw fallback name may hold separators or "..", which
                        ' would resolve outside the temp folder.
                        If Not IsInsideFolder(bsitemppath.Caption, oAttachmentFileString) Then
                            Logger.Warn(String.Format("Attachment path [{0}] is outside of the temp folder and will be skipped", oAttachmentFileString))
                            Continue For
                        End If

                        ' Single quotes are doubled so a quote in the name does not end the SQL
                        ' literal.
                        Dim mySQL As String = String.Format("SELECT * FROM IDB.DBO.TBIDB_DOC_INFO WHERE FILENAME_EXT = '{0}'", oFilename_complete.Replace("'", "''"))
                        Dim myTable As DataTable = MyDatabase.GetDatatable(mySQL)

                        ' A Nothing result means the attachment is neither saved nor reported.
                        If Not IsNothing(myTable) Then

                            ' Zero rows means the name is not yet recorded, so the attachment is
                            ' saved unless the file already exists on disk.
                            If myTable.Rows.Count = 0 Then
                                ' Does not exist

                                strWorking = "  ## Attachment NOT EXISTING ##"

                                Logger.Info(strWorking)

                                ListBox1.Items.Add(strWorking)

                                ''''''''''''''''''''''''''''''''''' ACTION '''''''''''''''''''''''''''''''''''''''''

                                'Then save it if File is not already existing
                                If IO.File.Exists(oAttachmentFileString) = False Then
                                    Logger.Debug(String.Format("Trying to save attachment [{0}]", oAttachmentFileString))

                                    Try
                                        oAttachment.Save(oAttachmentFileString)

                                        Dim oFileInfo As FileInfo = New FileInfo(oAttachmentFileString)
                                        Dim oFileLength As Long = oFileInfo.Length

                                        ' A zero-length result is deleted so the File.Exists check
                                        ' does not skip this attachment on the next run.
                                        If oFileLength > 0 Then
                                            Logger.Info(String.Format("  Attachment saved to [{0}]", oAttachmentFileString))
                                        Else
                                            Logger.Warn("##!! oFileLenth for AttachmentObjects is 0 !!##")

                                            Try
                                                ' Ensure that the target does not exist.
                                                File.Delete(oAttachmentFileString)
                                            Catch ex As Exception
                                                Logger.Error(ex)
                                            End Try
                                        End If
                                    Catch ex As Exception
                                        Logger.Warn(String.Format("Error while saving attachment-name: {0} - AttachmentName: {1}", ex.Message, oAttachmentFileString))
                                    End Try
                                Else
                                    ListBox1.Items.Add("EXATTMNT - Attachment (" & oAttachmentFileString & ") already existing!")
                                    Logger.Info("EXATTMNT - Attachment (" & oAttachmentFileString & ") already existing!", False, "EXTRACT_ATTACHMENTS")

                                End If
                            Else
                                strWorking = "  ALL OK! EXISTING"
                                Logger.Info(strWorking)

                                ListBox1.Items.Add(strWorking)
                            End If
                        End If

                    Catch ex As Exception
                        Logger.Warn(String.Format("Error while creating and saving attachment-name: {0} - AttachmentName: {1}", ex.Message, oAttachmentFileString))
                    End Try

                    ' Clears only the variable; the enclosing loop keeps the attachment collection
                    ' it already fetched.
                    MyMsg = Nothing

                Next

            Catch ex As Exception
                Logger.Error(ex)
            End Try

        Next
    End Sub

    Private Function IsInsideFolder(ByVal folderPath As String, ByVal filePath As String) As Boolean
        ' The trailing separator makes "C:\Temp2\a" fail against "C:\Temp"; an empty folder path
        ' resolves to the current directory.
        Dim oBase As String = Path.GetFullPath(If(String.IsNullOrEmpty(folderPath), ".", folderPath)).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
        Dim oFull As String = Path.GetFullPath(filePath)
        ' Example: folder "C:\Temp" and file "C:\Temp\abc~a.pdf" give base "C:\Temp\", so the
        ' match is true, ignoring case.
        Return oFull.StartsWith(oBase, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function CleanInput(ByVal strIn As String) As String
        ' /// The Regex class is in the SYSTEM.TEXT.REGULAREXPRESSIONS namespace ///
        Try
            Return Regex.Replace(strIn, "[^\w\.@-]", "")
        Catch ex As Exception
            Logger.Error(ex)
            ' The empty result tells the caller to fall back to the unmodified attachment name.
            Return String.Empty
        End Try
    End Function


End Class
