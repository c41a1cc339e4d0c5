Imports SelviRex.Modules.Logging

''' <summary>
''' windream access through its session object (reached with CreateObject): the object types,
''' their indices and the import of a file with its index values.
''' </summary>
Public Class clsWindream_allgemein
    Private ReadOnly _logger As Logger
    Private ReadOnly _session As Object

    Public Sub New(LogConfig As LogConfig)
        _logger = LogConfig.GetLogger()
        Try
            _session = CreateObject("windream.Session")
        Catch ex As Exception
            _logger.Error(ex, "Could not create the windream session:")
        End Try
    End Sub

    ''' <summary>
    ''' The object types, or Nothing on an error.
    ''' </summary>
    Public Function GetObjecttypesAsStrings() As String()
        Try
            Return _session.GetObjecttypes()
        Catch ex As Exception
            _logger.Error(ex, "Error in GetObjecttypesAsStrings:")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The indices of an object type, or Nothing on an error.
    ''' </summary>
    Public Function GetIndicesByObjecttype(objecttype As String) As String()
        Try
            Return _session.GetIndices(objecttype)
        Catch ex As Exception
            _logger.Error(ex, "Error in GetIndicesByObjecttype:")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Imports a file as <paramref name="name"/> into the windream folder with the object type and
    ''' index values; the stored file's path, or Nothing on an error.
    ''' </summary>
    Public Function Import(file As String, objecttype As String, folder As String, name As String, indexNames As List(Of String), indexValues As List(Of String)) As String
        Try
            Dim stored As String = _session.Import(file, objecttype, folder, name, indexNames.ToArray(), indexValues.ToArray())
            _logger.Info("windream import of [{0}] as [{1}]", file, stored)
            Return stored
        Catch ex As Exception
            _logger.Error(ex, "Error in windream import:")
            Return Nothing
        End Try
    End Function
End Class
