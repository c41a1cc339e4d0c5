Imports System.Data.SqlClient
Imports SelviRex.Modules.Logging

''' <summary>
''' The profiler's SQL Server database. Values in the statements are given as parameters
''' @p0, @p1, ... in the order of the values passed.
''' </summary>
Public Class clsDatabase
    Private ReadOnly _logger As Logger
    Private _conString As String

    Public Sub New(LogConfig As LogConfig, conString As String)
        _logger = LogConfig.GetLogger()
        _conString = conString
    End Sub

    ''' <summary>
    ''' Opens the connection once to check it and loads the service's configuration
    ''' (CHECK_INTERVALL_MINUTES into ClassCurrent.TIMER_INTERVALL). False when it can't connect.
    ''' </summary>
    Public Function Init(conString As String) As Boolean
        Try
            _conString = conString
            Using connection As New SqlConnection(conString)
                connection.Open()
            End Using
            Dim dt As DataTable = Return_Datatable("SELECT CHECK_INTERVALL_MINUTES FROM TBEMLP_CONFIG WHERE GUID = 1")
            If dt IsNot Nothing AndAlso dt.Rows.Count = 1 AndAlso Not IsDBNull(dt.Rows(0)(0)) Then
                ClassCurrent.TIMER_INTERVALL = CInt(dt.Rows(0)(0))
            End If
            _logger.Debug("Database connected, check interval {0} minutes", ClassCurrent.TIMER_INTERVALL)
            Return True
        Catch ex As Exception
            _logger.Error(ex, "Could not connect to the database:")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The rows of a query, or Nothing on an error.
    ''' </summary>
    Public Function Return_Datatable(sql As String, ParamArray values() As Object) As DataTable
        Try
            Using connection As New SqlConnection(_conString), adapter As New SqlDataAdapter(Command(sql, connection, values))
                Dim dt As New DataTable
                adapter.Fill(dt)
                Return dt
            End Using
        Catch ex As Exception
            _logger.Error(ex, "Error in Return_Datatable: " & sql)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Runs a statement; True when it ran. logStatement writes the statement into the log first.
    ''' </summary>
    Public Function Execute_non_Query(sql As String, logStatement As Boolean, ParamArray values() As Object) As Boolean
        Try
            If logStatement Then _logger.Info("Execute_non_Query: {0}", sql)
            Using connection As New SqlConnection(_conString)
                connection.Open()
                Command(sql, connection, values).ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            _logger.Error(ex, "Error in Execute_non_Query: " & sql)
            Return False
        End Try
    End Function

    Private Shared Function Command(sql As String, connection As SqlConnection, values() As Object) As SqlCommand
        Dim cmd As New SqlCommand(sql, connection)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
        Next
        Return cmd
    End Function
End Class
