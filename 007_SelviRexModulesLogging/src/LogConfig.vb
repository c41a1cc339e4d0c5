Imports NLog.Config
Imports NLog.Targets

''' <summary>
''' Where a program logs to and at what level: one NLog factory with one log file a day in
''' LogDirectory. Files older than the days to keep are deleted when the config is created.
''' </summary>
Public Class LogConfig

    Public Enum PathType
        AppDataRoaming
        CustomPath
        Absolute
    End Enum

    Private ReadOnly _factory As New NLog.LogFactory()
    Private ReadOnly _rule As LoggingRule
    Private _debug As Boolean

    Public ReadOnly Property LogDirectory As String

    Public Sub New(pPathType As PathType, pPath As String, pSuffix As String, pCompanyName As String, pProductName As String, pKeepDays As Integer)
        If pPathType = PathType.AppDataRoaming Then
            LogDirectory = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), pCompanyName, pProductName, "Log")
        Else
            LogDirectory = pPath
        End If
        Directory.CreateDirectory(LogDirectory)

        For Each oFile As FileInfo In New DirectoryInfo(LogDirectory).GetFiles("*.log")
            If oFile.LastWriteTime < Now.AddDays(-pKeepDays) Then oFile.Delete()
        Next

        Dim oTarget As New FileTarget("file") With {
            .FileName = Path.Combine(LogDirectory, pProductName & "_${shortdate}" & pSuffix & ".log"),
            .Layout = "${longdate}|${level:uppercase=true}|${logger}|${message}${onexception:${newline}${exception:format=tostring}}"
        }
        Dim oConfig As New LoggingConfiguration(_factory)
        _rule = New LoggingRule("*", NLog.LogLevel.Info, oTarget)
        oConfig.AddTarget(oTarget)
        oConfig.LoggingRules.Add(_rule)
        _factory.Configuration = oConfig
    End Sub

    ''' <summary>Debug lines are written only while this is True.</summary>
    Public Property Debug As Boolean
        Get
            Return _debug
        End Get
        Set(value As Boolean)
            _debug = value
            _rule.SetLoggingLevels(If(value, NLog.LogLevel.Debug, NLog.LogLevel.Info), NLog.LogLevel.Fatal)
            _factory.ReconfigExistingLoggers()
        End Set
    End Property

    ''' <summary>A logger named after the calling class.</summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function GetLogger() As Logger
        Return GetLogger(New StackFrame(1).GetMethod().DeclaringType.FullName)
    End Function

    Public Function GetLogger(pName As String) As Logger
        Return New Logger(Me, _factory.GetLogger(pName))
    End Function

End Class
