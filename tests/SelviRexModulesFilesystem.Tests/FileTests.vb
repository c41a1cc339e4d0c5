Public Class FileTests

    Private ReadOnly _file As New SelviRex.Modules.Filesystem.File(New LogConfig(LogConfig.PathType.Absolute, Path.Combine(Path.GetTempPath(), "fstest-log"), Nothing, "Northwind Labs", "Tester", 90))

    <Fact>
    Public Sub GetVersionedFilename_StepsPastExistingFiles()
        Dim oFolder = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fstest-" & Guid.NewGuid().ToString("N"))).FullName
        Dim oPath = Path.Combine(oFolder, "mail.eml")
        Assert.Equal(oPath, _file.GetVersionedFilename(oPath))
        IO.File.WriteAllText(oPath, "1")
        IO.File.WriteAllText(Path.Combine(oFolder, "mail~2.eml"), "2")
        Assert.Equal(Path.Combine(oFolder, "mail~3.eml"), _file.GetVersionedFilename(oPath))
        Directory.Delete(oFolder, True)
    End Sub

    <Fact>
    Public Sub GetCleanPath_StripsTheFileNameAndKeepsTheFolder()
        Dim oFolder = Path.Combine(Path.GetTempPath(), "a b")
        Assert.Equal(Path.Combine(oFolder, "Re Angebot.eml"), _file.GetCleanPath(Path.Combine(oFolder, "Re: Angebot?*.eml")))
    End Sub

End Class
