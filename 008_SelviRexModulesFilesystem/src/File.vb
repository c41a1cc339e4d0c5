Imports SelviRex.Modules.Language

''' <summary>
''' File name helpers.
''' </summary>
Public Class File

    Private ReadOnly _logger As Logger

    Public Sub New(pLogConfig As LogConfig)
        _logger = pLogConfig.GetLogger()
    End Sub

    ''' <summary>The path with its file name freed of characters a file name can't hold; the folder is kept.</summary>
    Public Function GetCleanPath(pFilePath As String) As String
        Dim oCleanName = Utils.RemoveInvalidCharacters(Path.GetFileName(pFilePath))
        Return Path.Combine(Path.GetDirectoryName(pFilePath), oCleanName)
    End Function

    ''' <summary>The path itself while no file has it, else the first free "name~N.ext" from N = 2 on.</summary>
    Public Function GetVersionedFilename(pFilePath As String) As String
        Dim oVersioned = pFilePath
        Dim oVersion = 1
        While IO.File.Exists(oVersioned)
            oVersion += 1
            oVersioned = Path.Combine(Path.GetDirectoryName(pFilePath), String.Format("{0}~{1}{2}", Path.GetFileNameWithoutExtension(pFilePath), oVersion, Path.GetExtension(pFilePath)))
        End While
        _logger.Debug("Versioned filename for [{0}] is [{1}]", pFilePath, oVersioned)
        Return oVersioned
    End Function

End Class
