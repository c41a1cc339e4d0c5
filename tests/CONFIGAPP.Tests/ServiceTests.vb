Imports CONFIG_APP
Imports SelviRex.Modules.Logging

Public Class ServiceTests

    <Fact>
    Public Sub CheckIntervalAndLogErrorsOnly_AreWrittenToTheConfig_AndLogErrorsOnlyTurnsDebugOff()
        Dim saved = Sql("SELECT CHECK_INTERVALL_MINUTES, LOG_ERRORS_ONLY FROM TBEMLP_CONFIG WHERE GUID = 1").Rows(0)
        Try
            Using form = Open()
                form.TabControl1.SelectedIndex = 1
                Assert.Equal(CDec(saved(0)), form.CHECK_INTERVALL_MINUTESNumericUpDown.Value)
                form.CHECK_INTERVALL_MINUTESNumericUpDown.Value = CInt(saved(0)) + 1
                form.LOG_ERRORS_ONLYCheckBox.Checked = True
                Pump(300)
                Dim row = Sql("SELECT * FROM TBEMLP_CONFIG WHERE GUID = 1").Rows(0)
                Assert.Equal({CStr(CInt(saved(0)) + 1), "True", Environment.UserName}, {row("CHECK_INTERVALL_MINUTES"), row("LOG_ERRORS_ONLY"), row("CHANGED_WHO")}.Select(Function(v) CStr(v)))
                Assert.False(Field(Of LogConfig)(form, "MyLogger").Debug)
                form.LOG_ERRORS_ONLYCheckBox.Checked = False
                Assert.True(Field(Of LogConfig)(form, "MyLogger").Debug)
            End Using
        Finally
            Sql("UPDATE TBEMLP_CONFIG SET CHECK_INTERVALL_MINUTES = @p0, LOG_ERRORS_ONLY = @p1 WHERE GUID = 1", saved(0), saved(1))
        End Try
    End Sub

    <Fact>
    Public Sub History_ShowsTheWorkedMails()
        Dim id = "<" & Guid.NewGuid().ToString("N") & "@profiler.test>"
        Sql("INSERT INTO TBEMLP_HISTORY (WORK_PROCESS, EMAIL_MSGID, EMAIL_SUBJECT) VALUES ('ProcessManager', @p0, 'history')", id)
        Try
            Using form = Open()
                form.TabControl1.SelectedIndex = 2
                Assert.Contains(id, form.TBEMLP_HISTORYBindingSource.Cast(Of DataRowView).Select(Function(r) CStr(r("EMAIL_MSGID"))))
            End Using
        Finally
            Sql("DELETE FROM TBEMLP_HISTORY WHERE EMAIL_MSGID = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub LogFolder_IsOpened()
        Dim bin = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "bin")).FullName
        Dim opened = Path.Combine(bin, "opened")
        File.WriteAllText(Path.Combine(bin, "xdg-open"), "#!/bin/sh" & vbLf & "printf %s ""$1"" > " & opened & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(bin, "xdg-open")).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", bin & ":" & Environment.GetEnvironmentVariable("PATH"))
        Using form = Open()
            Handle(form, "btnShowLogpath_Click")
            Assert.True(WaitFor(Function() File.Exists(opened), 5))
            Assert.Equal(Field(Of LogConfig)(form, "MyLogger").LogDirectory, File.ReadAllText(opened))
        End Using
    End Sub

    <Fact>
    Public Sub Windream_ObjectTypesAndTheirIndices_AreListedWithUseWM()
        Global.CONFIG_APP.My.MySettings.Default("USE_WM") = True
        Try
            Using form = Open()
                Assert.Equal({"Email", "Rechnung"}, form.WM_OBJEKTTYPEComboBox.Items.Cast(Of String))
                form.WM_OBJEKTTYPEComboBox.SelectedIndex = 1
                Assert.Equal({"", "Rechnungsnummer", "Lieferant", "Betrag", "Body text"}, form.INDEXNAMEIndexStepsComboBox.Items.Cast(Of String))
            End Using
        Finally
            Global.CONFIG_APP.My.MySettings.Default("USE_WM") = False
        End Try
    End Sub

End Class
