' Runs as a Windows service that prepares logging and configuration on start and then processes
' mail profiles again and again in the background. OnStart sets up the logger, removes old log
' files, checks the connection string and database, and connects a BackgroundWorker to RUN_THREAD
' and ThreadRunner_Completed. A timer then calls Thread_Run, which starts the worker only when it
' is idle, and one run is also started at once. Each run builds a new clsWorker from the
' application settings, so only the logger is shared between runs.
Imports SelviRex.Modules.Logging
Imports SelviRex.EMLProfiler
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.ComponentModel
Imports System.IO
Imports System.Timers

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Public Class MyService
    Inherits System.ServiceProcess.ServiceBase

    Private _threadRunner As BackgroundWorker 'This thread only loads the files as a batch, one after the other
    Private MyLogger As LogConfig
    Private Logger As SelviRex.Modules.Logging.Logger
    Private _database As clsDatabase
    Private _email As clsEmail
    Private _windream As clsWindream_allgemein
    Private _workmail As clsWorkEmail

    Sub New()
        InitializeComponent()

    End Sub

    Protected Overrides Sub OnStart(ByVal args() As String)

        Try

            'Start logging
            MyLogger = New LogConfig(LogConfig.PathType.Absolute,
                                       IO.Path.Combine(My.Application.Info.DirectoryPath, "Log"), Nothing, "Northwind Labs", "NL EmailProfiler", 90)

            Logger = MyLogger.GetLogger

            'Delete old log-files > 30 days----------------------------------
            Try
                Dim LogDirectory As New System.IO.DirectoryInfo(MyLogger.LogDirectory)
                ' Sorting oldest first lets the loop below stop at the first file that is young
                ' enough, because every file after it was created later.
                Dim files As System.IO.FileInfo() = LogDirectory.GetFiles.OrderBy(Function(f) f.CreationTime).ToArray()

                For Each file As System.IO.FileInfo In files
                    ' Days counts only whole days, so a file 29 days and 23 hours old gives 29 and
                    ' is kept, while one 30 days old is deleted.
                    If (Now() - file.CreationTime).Days > 29 Then
                        file.Delete()
                    Else
                        Exit For 'The later files are newer
                    End If
                Next
            Catch ex As Exception

            End Try


            Logger.Info("## Service started  ## ")

            ' Leaving here keeps the service process running, but no worker or timer is ever
            ' created, so no mail is processed until the setting is filled and the service is
            ' restarted.
            If My.Settings.MyConnectionString = String.Empty Then
                Logger.Warn("NO CONNECTIONSTRING CONFIGURED.")
                Exit Sub
            End If


            If My.Settings.DEBUG Then
                Logger.Info("DEBUG ACTIVATED")
                MyLogger.Debug = True
            Else
                MyLogger.Debug = False
            End If


            _database = New clsDatabase(MyLogger, My.Settings.MyConnectionString)
            _email = New clsEmail(MyLogger)
            Logger.Debug("_database and _email initialized")

            _workmail = New clsWorkEmail(MyLogger, My.Settings.MyConnectionString, My.Settings.FB_DATASOURCE, My.Settings.FB_DATABASE,
                                              My.Settings.FB_USER, My.Settings.FB_PW, My.Settings.USE_WM, My.Settings.EmailAccountID)

            Logger.Debug("_workmail initialized")

            ' If the connection fails, the method returns before the worker and timer exist, so
            ' Thread_Run is never wired up and nothing is processed.
            If _database.Init(My.Settings.MyConnectionString) = False Then
                Logger.Warn("ATTENTION: No Connection was established!")
                Exit Sub
            End If

            _threadRunner = New BackgroundWorker
            _threadRunner.WorkerReportsProgress = True
            _threadRunner.WorkerSupportsCancellation = True
            AddHandler _threadRunner.DoWork, AddressOf Me.RUN_THREAD
            AddHandler _threadRunner.RunWorkerCompleted, AddressOf Me.ThreadRunner_Completed


            'Timer starts here.
            Dim timer As New System.Timers.Timer
            AddHandler timer.Elapsed, AddressOf Thread_Run
            ' The interval setting is taken as minutes and multiplied into milliseconds, so a
            ' value of 5 gives 300000 ms between ticks.
            timer.Interval = ClassCurrent.TIMER_INTERVALL * 60000
            timer.Enabled = True
            Logger.Debug("...Timer started.")
            'End Timer
            _threadRunner.RunWorkerAsync()

        Catch ex As Exception
            Logger.Error(ex)
        End Try


    End Sub

    Public Sub Thread_Run()

        ' A tick that arrives while a batch is still running is skipped rather than queued,
        ' because RunWorkerAsync on a busy worker throws; the skipped work is done by the next
        ' idle tick.
        If Not _threadRunner.IsBusy Then
            _threadRunner.RunWorkerAsync()
        End If

    End Sub

    Public Sub RUN_THREAD(sender As Object, e As DoWorkEventArgs)

        Try

            ' A new worker is built on every run, so settings are read afresh each time and no
            ' state carries over from the previous batch.
            Dim _worker As New clsWorker(MyLogger, My.Settings.MyConnectionString, 0, My.Settings.FB_DATASOURCE, My.Settings.FB_DATABASE, My.Settings.FB_USER, My.Settings.FB_PW, My.Settings.USE_WM, My.Settings.EmailAccountID, "")
            _worker.Start_WorkingProfiles(False)

        Catch ex As Exception
            ' Because the exception is caught and logged here, a failed batch does not leave the
            ' worker busy and the next timer tick can start it again.
            Logger.Error(ex)
        End Try

    End Sub

    Protected Overrides Sub OnStop()

        Logger.Info("## Service was stopped manually. ##")

    End Sub

    Private Sub ThreadRunner_Completed(sender As Object, e As RunWorkerCompletedEventArgs)

        'This event handler is executed after the background worker is done or an error occurs.
        Try
            If e.Cancelled Then
                ' The failure is written to the Windows event log under the service name as well
                ' as to the file log.
                System.Diagnostics.EventLog.WriteEntry("NL EmailProfiler", "The thread was cancelled!", EventLogEntryType.Error)
                Logger.Warn("## The thread was cancelled.")
            ElseIf Not e.Error Is Nothing Then
                System.Diagnostics.EventLog.WriteEntry("NL EmailProfiler", "Unexpected error in thread!", EventLogEntryType.Error)
                Logger.Warn("Unexpected error in thread: " & e.Error.Message)
            End If

        Catch ex As Exception
            Logger.Error(ex)
        End Try

    End Sub

#Region "Installer"
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    <MTAThread()>
    <System.Diagnostics.DebuggerNonUserCode()>
    Public Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase
        ' The process hosts exactly one service, this class, which ServiceBase.Run then drives
        ' through OnStart and OnStop.
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New MyService}
        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.AutoLog = False
        Me.ServiceName = "NL EmailProfiler"

    End Sub
#End Region
End Class
