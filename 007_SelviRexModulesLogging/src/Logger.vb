''' <summary>
''' Writes lines through NLog; messages with arguments are formatted as String.Format does.
''' </summary>
Public Class Logger

    Private ReadOnly _config As LogConfig
    Private ReadOnly _logger As NLog.Logger

    Friend Sub New(pConfig As LogConfig, pLogger As NLog.Logger)
        _config = pConfig
        _logger = pLogger
    End Sub

    Private Shared Function Format(pMessage As String, pArgs As Object()) As String
        If pArgs Is Nothing OrElse pArgs.Length = 0 Then Return pMessage
        Return String.Format(pMessage, pArgs)
    End Function

    Public Sub Debug(pMessage As String, ParamArray pArgs As Object())
        If _logger.IsDebugEnabled Then _logger.Debug(Format(pMessage, pArgs))
    End Sub

    Public Sub Info(pMessage As String, ParamArray pArgs As Object())
        _logger.Info(Format(pMessage, pArgs))
    End Sub

    ''' <summary>An info line marked with its module; a debug-only line is written only while Debug is on.</summary>
    Public Sub Info(pMessage As String, pDebugOnly As Boolean, pModule As String)
        If pDebugOnly AndAlso Not _config.Debug Then Exit Sub
        _logger.Info("[{0}] {1}", pModule, pMessage)
    End Sub

    Public Sub Warn(pMessage As String, ParamArray pArgs As Object())
        _logger.Warn(Format(pMessage, pArgs))
    End Sub

    Public Sub [Error](pMessage As String, ParamArray pArgs As Object())
        _logger.Error(Format(pMessage, pArgs))
    End Sub

    Public Sub [Error](pException As Exception)
        _logger.Error(pException, pException.Message)
    End Sub

    Public Sub [Error](pException As Exception, pMessage As String)
        _logger.Error(pException, pMessage)
    End Sub

End Class
