Imports CONFIG_APP

Public Class ConnectionTests

    <Fact>
    Public Sub FirstStart_SaysSo_ThenListsDatabases_TestsAndSavesTheConnection()
        Using form = Open("")
            Assert.Contains(Boxes, Function(b) b.StartsWith("No Databaseconnection configured"))
            Assert.Equal(1, form.TabControl1.SelectedIndex)
            Assert.Equal("Please add a connection!", form.tslblstatus.Text)

            form.txtServer.Text = "127.0.0.1," & Port
            form.txtUser.Text = "sa"
            form.txtPasswort.Text = "sa"
            Handle(form, "cmbDatenbank_Click")
            Assert.Contains("DD_ECM", form.cmbDatenbank.Items.Cast(Of Object).Select(Function(i) CStr(i)))

            form.cmbDatenbank.Text = "DD_ECM"
            Boxes.Clear()
            Handle(form, "BtnConnect_Click_1")
            Assert.Equal({"Die Verbindung wurde erfolgreich aufgebaut!" & vbNewLine & "Möchten Sie diese Verbindung nun in der Anwendung speichern?"}, Boxes)
            Assert.Equal($"Data Source=127.0.0.1,{Port};Initial Catalog=DD_ECM;User ID=sa;Password=sa;Application Name=EMLProfiler_Client", Global.CONFIG_APP.My.MySettings.Default.MyConnectionString)
        End Using
    End Sub

End Class
