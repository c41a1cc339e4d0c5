Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The connection string that cmbDatenbank_Click and BtnConnect_Click_1 build and open;
    ''' BtnConnect_Click_1 stores it in My.Settings.MyConnectionString once the user confirms.
    ''' </summary>
    Private MyConnectionString As String

End Class
