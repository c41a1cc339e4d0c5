Public Class LogConfigTests

    Private Shared Function NewFolder() As String
        Dim oFolder = Path.Combine(Path.GetTempPath(), "logtest-" & Guid.NewGuid().ToString("N"))
        Return oFolder
    End Function

    Private Shared Function ReadLog(pConfig As LogConfig) As String
        Return String.Join("", Directory.GetFiles(pConfig.LogDirectory, "*.log").Select(Function(f) File.ReadAllText(f)))
    End Function

    <Fact>
    Public Sub LinesLandInTheDirectoryOfEachPathType()
        Dim oCustom = NewFolder()
        Dim oConfig As New LogConfig(LogConfig.PathType.CustomPath, oCustom, Nothing, "Northwind Labs", "Tester", 90)
        Assert.Equal(oCustom, oConfig.LogDirectory)
        oConfig.GetLogger().Info("custom {0}", 1)
        Assert.Contains("|INFO|SelviRex.Modules.Logging.Tests.LogConfigTests|custom 1", ReadLog(oConfig))

        Dim oRoaming As New LogConfig(LogConfig.PathType.AppDataRoaming, oCustom, Nothing, "Northwind Labs", "Tester" & Guid.NewGuid().ToString("N"), 90)
        Assert.Equal(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Northwind Labs", Path.GetFileName(Path.GetDirectoryName(oRoaming.LogDirectory)), "Log"), oRoaming.LogDirectory)
        oRoaming.GetLogger("named").Warn("roaming")
        Assert.Contains("|WARN|named|roaming", ReadLog(oRoaming))
        Directory.Delete(Path.GetDirectoryName(oRoaming.LogDirectory), True)
    End Sub

    <Fact>
    Public Sub DebugLinesOnlyWhileDebugIsOn()
        Dim oConfig As New LogConfig(LogConfig.PathType.Absolute, NewFolder(), Nothing, "Northwind Labs", "Tester", 90)
        Dim oLogger = oConfig.GetLogger()
        oLogger.Debug("hidden one")
        oLogger.Info("hidden two", True, "MOD")
        oConfig.Debug = True
        oLogger.Debug("shown {0}", "one")
        oLogger.Info("shown two", True, "MOD")
        oConfig.Debug = False
        oLogger.Debug("hidden three")
        Dim oLog = ReadLog(oConfig)
        Assert.DoesNotContain("hidden", oLog)
        Assert.Contains("|DEBUG|", oLog)
        Assert.Contains("shown one", oLog)
        Assert.Contains("[MOD] shown two", oLog)
    End Sub

    <Fact>
    Public Sub ExceptionsAreWrittenWithTheirMessage()
        Dim oConfig As New LogConfig(LogConfig.PathType.Absolute, NewFolder(), Nothing, "Northwind Labs", "Tester", 90)
        oConfig.GetLogger().Error(New InvalidOperationException("disk is gone"))
        oConfig.GetLogger().Error(New IOException("inner"), "while saving")
        oConfig.GetLogger().Error("plain {0} {{x}}", 7)
        Dim oLog = ReadLog(oConfig)
        Assert.Contains("|ERROR|", oLog)
        Assert.Contains("System.InvalidOperationException: disk is gone", oLog)
        Assert.Contains("while saving", oLog)
        Assert.Contains("plain 7 {x}", oLog)
    End Sub

    <Fact>
    Public Sub FilesOlderThanTheDaysToKeepAreDeleted()
        Dim oFolder = NewFolder()
        Directory.CreateDirectory(oFolder)
        Dim oOld = Path.Combine(oFolder, "old.log"), oRecent = Path.Combine(oFolder, "recent.log")
        File.WriteAllText(oOld, "x")
        File.WriteAllText(oRecent, "x")
        File.SetLastWriteTime(oOld, Now.AddDays(-11))
        File.SetLastWriteTime(oRecent, Now.AddDays(-9))
        Dim oConfig As New LogConfig(LogConfig.PathType.Absolute, oFolder, Nothing, "Northwind Labs", "Tester", 10)
        Assert.False(File.Exists(oOld))
        Assert.True(File.Exists(oRecent))
    End Sub

End Class
