''' <summary>
''' Reads from a SQL Server database through System.Data.SqlClient.
''' </summary>
Public Class MSSQLServer

    Private ReadOnly _logger As Logger
    Private ReadOnly _connectionString As String
    Private ReadOnly _timeout As Integer

    Public Sub New(pLogConfig As LogConfig, pConnectionString As String, pTimeoutSeconds As Integer)
        _logger = pLogConfig.GetLogger()
        _connectionString = pConnectionString
        _timeout = pTimeoutSeconds
    End Sub

    ''' <summary>The rows of the query, or Nothing when it fails (the error is logged).</summary>
    Public Function GetDatatable(pSQL As String) As DataTable
        Try
            Using oConnection As New SqlConnection(_connectionString)
                oConnection.Open()
                Using oCommand As New SqlCommand(pSQL, oConnection)
                    oCommand.CommandTimeout = _timeout
                    Dim oTable As New DataTable
                    Using oAdapter As New SqlDataAdapter(oCommand)
                        oAdapter.Fill(oTable)
                    End Using
                    _logger.Debug("GetDatatable: {0} rows for [{1}]", oTable.Rows.Count, pSQL)
                    Return oTable
                End Using
            End Using
        Catch ex As Exception
            _logger.Error(ex)
            _logger.Error("GetDatatable failed for [{0}]", pSQL)
            Return Nothing
        End Try
    End Function

End Class
