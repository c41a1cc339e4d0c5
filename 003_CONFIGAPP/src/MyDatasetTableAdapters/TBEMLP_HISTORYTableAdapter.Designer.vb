Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.SqlClient

Namespace MyDatasetTableAdapters

    '''<summary>
    '''Represents the connection and commands used to retrieve and save data.
    '''</summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.ComponentModel.ToolboxItem(true)>  _
    Public Class TBEMLP_HISTORYTableAdapter
        Inherits Global.System.ComponentModel.Component

        Private WithEvents _adapter As SqlDataAdapter

        Private _connection As SqlConnection

        Private _commandCollection() As SqlCommand

        Private _clearBeforeFill As Boolean

        Public Sub New()
            MyBase.New
            Me.ClearBeforeFill = true
        End Sub

        Protected Friend ReadOnly Property Adapter() As SqlDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me.InitAdapter
                End If
                Return Me._adapter
            End Get
        End Property

        Friend Property Connection() As SqlConnection
            Get
                If (Me._connection Is Nothing) Then
                    Me.InitConnection
                End If
                Return Me._connection
            End Get
            Set
                Me._connection = value
                If (Not (Me.Adapter.InsertCommand) Is Nothing) Then
                    Me.Adapter.InsertCommand.Connection = value
                End If
                If (Not (Me.Adapter.DeleteCommand) Is Nothing) Then
                    Me.Adapter.DeleteCommand.Connection = value
                End If
                If (Not (Me.Adapter.UpdateCommand) Is Nothing) Then
                    Me.Adapter.UpdateCommand.Connection = value
                End If
                For Each command As SqlCommand In Me.CommandCollection
                    command.Connection = value
                Next
            End Set
        End Property

        Protected ReadOnly Property CommandCollection() As SqlCommand()
            Get
                If (Me._commandCollection Is Nothing) Then
                    Me.InitCommandCollection
                End If
                Return Me._commandCollection
            End Get
        End Property

        Public Property ClearBeforeFill() As Boolean
            Get
                Return Me._clearBeforeFill
            End Get
            Set
                Me._clearBeforeFill = value
            End Set
        End Property

        Private Sub InitAdapter()
            Me._adapter = New SqlDataAdapter()
            Dim tableMapping As Global.System.Data.Common.DataTableMapping = New Global.System.Data.Common.DataTableMapping()
            tableMapping.SourceTable = "Table"
            tableMapping.DataSetTable = "TBEMLP_HISTORY"
            tableMapping.ColumnMappings.Add("GUID", "GUID")
            tableMapping.ColumnMappings.Add("WORK_PROCESS", "WORK_PROCESS")
            tableMapping.ColumnMappings.Add("EMAIL_DATE", "EMAIL_DATE")
            tableMapping.ColumnMappings.Add("EMAIL_MSGID", "EMAIL_MSGID")
            tableMapping.ColumnMappings.Add("EMAIL_SUBJECT", "EMAIL_SUBJECT")
            tableMapping.ColumnMappings.Add("EMAIL_BODY", "EMAIL_BODY")
            tableMapping.ColumnMappings.Add("EMAIL_SUBSTRING1", "EMAIL_SUBSTRING1")
            tableMapping.ColumnMappings.Add("EMAIL_SUBSTRING2", "EMAIL_SUBSTRING2")
            tableMapping.ColumnMappings.Add("COMMENT", "COMMENT")
            tableMapping.ColumnMappings.Add("ADDED_WHO", "ADDED_WHO")
            tableMapping.ColumnMappings.Add("ADDED_WHEN", "ADDED_WHEN")
            Me._adapter.TableMappings.Add(tableMapping)
            Me._adapter.DeleteCommand = New SqlCommand()
            Me._adapter.DeleteCommand.Connection = Me.Connection
            Me._adapter.DeleteCommand.CommandText = "DELETE FROM TBEMLP_HISTORY WHERE (GUID = @Original_GUID)"
            Me._adapter.DeleteCommand.CommandType = CommandType.Text
            Me._adapter.DeleteCommand.Parameters.Add(New SqlParameter("@Original_GUID", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "GUID", DataRowVersion.Original, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand = New SqlCommand()
            Me._adapter.InsertCommand.Connection = Me.Connection
            Me._adapter.InsertCommand.CommandText = "INSERT INTO TBEMLP_HISTORY (WORK_PROCESS, EMAIL_DATE, EMAIL_MSGID, EMAIL_SUBJECT, EMAIL_BO"& _
                "DY, EMAIL_SUBSTRING1, EMAIL_SUBSTRING2, COMMENT) VALUES (@WORK_PROCESS, @EMAIL_DATE, @EMAI"& _
                "L_MSGID, @EMAIL_SUBJECT, @EMAIL_BODY, @EMAIL_SUBSTRING1, @EMAIL_SUBSTRING2, @COMMENT); SEL"& _
                "ECT GUID, WORK_PROCESS, EMAIL_DATE, EMAIL_MSGID, EMAIL_SUBJECT, EMAIL_BODY, EMAIL_SUBSTRIN"& _
                "G1, EMAIL_SUBSTRING2, COMMENT, ADDED_WHO, ADDED_WHEN FROM TBEMLP_HISTORY WHERE (GUID = SCO"& _
                "PE_IDENTITY())"
            Me._adapter.InsertCommand.CommandType = CommandType.Text
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@WORK_PROCESS", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "WORK_PROCESS", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@EMAIL_DATE", SqlDbType.DateTime, 0, ParameterDirection.Input, 0, 0, "EMAIL_DATE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@EMAIL_MSGID", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_MSGID", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@EMAIL_SUBJECT", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_SUBJECT", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@EMAIL_BODY", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_BODY", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@EMAIL_SUBSTRING1", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_SUBSTRING1", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@EMAIL_SUBSTRING2", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_SUBSTRING2", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@COMMENT", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "COMMENT", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand = New SqlCommand()
            Me._adapter.UpdateCommand.Connection = Me.Connection
            Me._adapter.UpdateCommand.CommandText = "UPDATE TBEMLP_HISTORY SET WORK_PROCESS = @WORK_PROCESS, EMAIL_DATE = @EMAIL_DATE, EMAIL_MS"& _
                "GID = @EMAIL_MSGID, EMAIL_SUBJECT = @EMAIL_SUBJECT, EMAIL_BODY = @EMAIL_BODY, EMAIL_SUBSTR"& _
                "ING1 = @EMAIL_SUBSTRING1, EMAIL_SUBSTRING2 = @EMAIL_SUBSTRING2, COMMENT = @COMMENT WHERE ("& _
                "GUID = @Original_GUID); SELECT GUID, WORK_PROCESS, EMAIL_DATE, EMAIL_MSGID, EMAIL_SUBJECT,"& _
                " EMAIL_BODY, EMAIL_SUBSTRING1, EMAIL_SUBSTRING2, COMMENT, ADDED_WHO, ADDED_WHEN FROM TBEML"& _
                "P_HISTORY WHERE (GUID = @GUID)"
            Me._adapter.UpdateCommand.CommandType = CommandType.Text
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@WORK_PROCESS", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "WORK_PROCESS", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@EMAIL_DATE", SqlDbType.DateTime, 0, ParameterDirection.Input, 0, 0, "EMAIL_DATE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@EMAIL_MSGID", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_MSGID", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@EMAIL_SUBJECT", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_SUBJECT", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@EMAIL_BODY", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_BODY", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@EMAIL_SUBSTRING1", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_SUBSTRING1", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@EMAIL_SUBSTRING2", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "EMAIL_SUBSTRING2", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@COMMENT", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "COMMENT", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@Original_GUID", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "GUID", DataRowVersion.Original, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@GUID", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "GUID", DataRowVersion.Original, false, Nothing, "", "", ""))
        End Sub

        Private Sub InitConnection()
            Me._connection = New SqlConnection()
            Me._connection.ConnectionString = Global.CONFIG_APP.My.MySettings.Default.MyDatasetConnString
        End Sub

        Private Sub InitCommandCollection()
            Me._commandCollection = New SqlCommand(0) {}
            Me._commandCollection(0) = New SqlCommand()
            Me._commandCollection(0).Connection = Me.Connection
            Me._commandCollection(0).CommandText = "SELECT GUID, WORK_PROCESS, EMAIL_DATE, EMAIL_MSGID, EMAIL_SUBJECT, EMAIL_BODY, EMAIL_SUBST"& _
                "RING1, EMAIL_SUBSTRING2, COMMENT, ADDED_WHO, ADDED_WHEN FROM TBEMLP_HISTORY"
            Me._commandCollection(0).CommandType = CommandType.Text
        End Sub

        Public Overloads Overridable Function Fill(ByVal dataTable As MyDataset.TBEMLP_HISTORYDataTable) As Integer
            Me.Adapter.SelectCommand = Me.CommandCollection(0)
            If (Me.ClearBeforeFill = true) Then
                dataTable.Clear
            End If
            Dim returnValue As Integer = Me.Adapter.Fill(dataTable)
            Return returnValue
        End Function

        Public Overloads Overridable Function Update(ByVal dataTable As MyDataset.TBEMLP_HISTORYDataTable) As Integer
            Return Me.Adapter.Update(dataTable)
        End Function

        Public Overloads Overridable Function Update(ByVal dataSet As MyDataset) As Integer
            Return Me.Adapter.Update(dataSet, "TBEMLP_HISTORY")
        End Function

        Public Overloads Overridable Function Update(ByVal dataRows() As Global.System.Data.DataRow) As Integer
            Return Me.Adapter.Update(dataRows)
        End Function
    End Class

End Namespace
