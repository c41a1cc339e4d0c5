''' <summary>
''' MSSQLServer against the SQL Server stand-in started with the schema (stubs/SqlServer/start.sh;
''' port from EMLP_SQL_PORT, 1433 when unset).
''' </summary>
Public Class MSSQLServerTests

    Private Shared ReadOnly Port As String = If(Environment.GetEnvironmentVariable("EMLP_SQL_PORT"), "1433")
    Private Shared ReadOnly ConString As String = $"Data Source=127.0.0.1,{Port};Initial Catalog=DD_ECM;User ID=sa;Password=sa"

    Private ReadOnly _config As New LogConfig(LogConfig.PathType.CustomPath, Path.Combine(Path.GetTempPath(), "dbtest-" & Guid.NewGuid().ToString("N")), Nothing, "Northwind Labs", "Tester", 90)

    Private Function ReadLog() As String
        Return String.Join("", Directory.GetFiles(_config.LogDirectory, "*.log").Select(Function(f) File.ReadAllText(f)))
    End Function

    Private Shared Sub Execute(pSQL As String, pName As String)
        Using oConnection As New SqlConnection(ConString)
            oConnection.Open()
            Using oCommand As New SqlCommand(pSQL, oConnection)
                oCommand.Parameters.AddWithValue("@name", pName)
                oCommand.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GetDatatableReturnsTheRows()
        Dim oTable = New MSSQLServer(_config, ConString, 120).GetDatatable("SELECT GUID, CHECK_INTERVALL_MINUTES FROM TBEMLP_CONFIG WHERE GUID = 1")
        Assert.Equal(1, oTable.Rows.Count)
        Assert.Equal(1, oTable.Rows(0)("GUID"))
    End Sub

    <Fact>
    Public Sub GetDatatableReachesAnotherDatabaseByItsThreePartName()
        ' As brariRa asks for a saved attachment: from DD_ECM into IDB, any case of the name.
        Dim oName = $"<{Guid.NewGuid():N}@test>~Invoice.pdf"
        Execute("INSERT INTO IDB.DBO.TBIDB_DOC_INFO (FILENAME_EXT) VALUES (@name)", oName)
        Try
            Dim oDatabase As New MSSQLServer(_config, ConString, 120)
            Dim oTable = oDatabase.GetDatatable($"SELECT * FROM IDB.DBO.TBIDB_DOC_INFO WHERE FILENAME_EXT = '{oName.ToUpper()}'")
            Assert.Equal(1, oTable.Rows.Count)
            Assert.Equal(oName, oTable.Rows(0)("FILENAME_EXT"))
            Assert.Equal(0, oDatabase.GetDatatable("SELECT * FROM IDB.DBO.TBIDB_DOC_INFO WHERE FILENAME_EXT = 'none~none.pdf'").Rows.Count)
        Finally
            Execute("DELETE FROM IDB.DBO.TBIDB_DOC_INFO WHERE FILENAME_EXT = @name", oName)
        End Try
    End Sub

    <Fact>
    Public Sub GetDatatableGivesNothingAndLogsOnAnError()
        Assert.Null(New MSSQLServer(_config, ConString, 120).GetDatatable("SELECT * FROM NO_SUCH_TABLE"))
        Assert.Contains("NO_SUCH_TABLE", ReadLog())
        Assert.Contains("|ERROR|", ReadLog())

        Dim oUnreachable = ConString.Replace("DD_ECM", "NO_SUCH_DATABASE")
        Assert.Null(New MSSQLServer(_config, oUnreachable, 120).GetDatatable("SELECT 1"))
    End Sub

End Class
