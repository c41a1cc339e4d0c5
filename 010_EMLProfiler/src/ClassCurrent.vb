''' <summary>
''' Values shared by the profiler's classes and the programs that run them.
''' </summary>
Public Class ClassCurrent
    ''' <summary>
    ''' Minutes between the service's runs: TBEMLP_CONFIG.CHECK_INTERVALL_MINUTES, read by
    ''' clsDatabase.Init; 5 until it has been read.
    ''' </summary>
    Public Shared TIMER_INTERVALL As Integer = 5
    ''' <summary>
    ''' Temp files the worker made (a mailbox mail written out as .eml). The config program deletes
    ''' them after a manual run; the next worker run deletes those still listed.
    ''' </summary>
    Public Shared TEMP_FILES As New List(Of String)
End Class
