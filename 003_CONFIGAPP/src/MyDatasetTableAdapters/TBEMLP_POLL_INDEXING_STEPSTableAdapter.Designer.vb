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
    Public Class TBEMLP_POLL_INDEXING_STEPSTableAdapter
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
            tableMapping.DataSetTable = "TBEMLP_POLL_INDEXING_STEPS"
            tableMapping.ColumnMappings.Add("GUID", "GUID")
            tableMapping.ColumnMappings.Add("STEP_ID", "STEP_ID")
            tableMapping.ColumnMappings.Add("INDEXNAME", "INDEXNAME")
            tableMapping.ColumnMappings.Add("INDEXVALUE", "INDEXVALUE")
            tableMapping.ColumnMappings.Add("ACTIVE", "ACTIVE")
            tableMapping.ColumnMappings.Add("USE_FOR_DIRECT_ANSWER", "USE_FOR_DIRECT_ANSWER")
            tableMapping.ColumnMappings.Add("SEQUENCE", "SEQUENCE")
            tableMapping.ColumnMappings.Add("ADDED_WHO", "ADDED_WHO")
            tableMapping.ColumnMappings.Add("ADDED_WHEN", "ADDED_WHEN")
            tableMapping.ColumnMappings.Add("CHANGED_WHO", "CHANGED_WHO")
            tableMapping.ColumnMappings.Add("CHANGED_WHEN", "CHANGED_WHEN")
            Me._adapter.TableMappings.Add(tableMapping)
            Me._adapter.DeleteCommand = New SqlCommand()
            Me._adapter.DeleteCommand.Connection = Me.Connection
            Me._adapter.DeleteCommand.CommandText = "DELETE FROM TBEMLP_POLL_INDEXING_STEPS WHERE (GUID = @Original_GUID)"
            Me._adapter.DeleteCommand.CommandType = CommandType.Text
            Me._adapter.DeleteCommand.Parameters.Add(New SqlParameter("@Original_GUID", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "GUID", DataRowVersion.Original, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand = New SqlCommand()
            Me._adapter.InsertCommand.Connection = Me.Connection
            Me._adapter.InsertCommand.CommandText = "INSERT INTO TBEMLP_POLL_INDEXING_STEPS (STEP_ID, INDEXNAME, INDEXVALUE, ACTIVE, USE_FOR_DI"& _
                "RECT_ANSWER, SEQUENCE, ADDED_WHO) VALUES (@STEP_ID, @INDEXNAME, @INDEXVALUE, @ACTIVE, @USE"& _
                "_FOR_DIRECT_ANSWER, @SEQUENCE, @ADDED_WHO); SELECT GUID, STEP_ID, INDEXNAME, INDEXVALUE, A"& _
                "CTIVE, USE_FOR_DIRECT_ANSWER, SEQUENCE, ADDED_WHO, ADDED_WHEN, CHANGED_WHO, CHANGED_WHEN F"& _
                "ROM TBEMLP_POLL_INDEXING_STEPS WHERE (GUID = SCOPE_IDENTITY())"
            Me._adapter.InsertCommand.CommandType = CommandType.Text
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@STEP_ID", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "STEP_ID", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@INDEXNAME", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "INDEXNAME", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@INDEXVALUE", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "INDEXVALUE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@ACTIVE", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "ACTIVE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@USE_FOR_DIRECT_ANSWER", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "USE_FOR_DIRECT_ANSWER", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@SEQUENCE", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "SEQUENCE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.InsertCommand.Parameters.Add(New SqlParameter("@ADDED_WHO", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "ADDED_WHO", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand = New SqlCommand()
            Me._adapter.UpdateCommand.Connection = Me.Connection
            Me._adapter.UpdateCommand.CommandText = "UPDATE TBEMLP_POLL_INDEXING_STEPS SET STEP_ID = @STEP_ID, INDEXNAME = @INDEXNAME, INDEXVAL"& _
                "UE = @INDEXVALUE, ACTIVE = @ACTIVE, USE_FOR_DIRECT_ANSWER = @USE_FOR_DIRECT_ANSWER, SEQUEN"& _
                "CE = @SEQUENCE, CHANGED_WHO = @CHANGED_WHO WHERE (GUID = @Original_GUID); SELECT GUID, STE"& _
                "P_ID, INDEXNAME, INDEXVALUE, ACTIVE, USE_FOR_DIRECT_ANSWER, SEQUENCE, ADDED_WHO, ADDED_WHE"& _
                "N, CHANGED_WHO, CHANGED_WHEN FROM TBEMLP_POLL_INDEXING_STEPS WHERE (GUID = @GUID)"
            Me._adapter.UpdateCommand.CommandType = CommandType.Text
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@STEP_ID", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "STEP_ID", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@INDEXNAME", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "INDEXNAME", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@INDEXVALUE", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "INDEXVALUE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@ACTIVE", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "ACTIVE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@USE_FOR_DIRECT_ANSWER", SqlDbType.Bit, 0, ParameterDirection.Input, 0, 0, "USE_FOR_DIRECT_ANSWER", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@SEQUENCE", SqlDbType.Int, 0, ParameterDirection.Input, 0, 0, "SEQUENCE", DataRowVersion.Current, false, Nothing, "", "", ""))
            Me._adapter.UpdateCommand.Parameters.Add(New SqlParameter("@CHANGED_WHO", SqlDbType.VarChar, 0, ParameterDirection.Input, 0, 0, "CHANGED_WHO", DataRowVersion.Current, false, Nothing, "", "", ""))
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
            Me._commandCollection(0).CommandText = "SELECT GUID, STEP_ID, INDEXNAME, INDEXVALUE, ACTIVE, USE_FOR_DIRECT_ANSWER, SEQUENCE, ADDE"& _
                "D_WHO, ADDED_WHEN, CHANGED_WHO, CHANGED_WHEN FROM TBEMLP_POLL_INDEXING_STEPS"
            Me._commandCollection(0).CommandType = CommandType.Text
        End Sub

        Public Overloads Overridable Function Fill(ByVal dataTable As MyDataset.TBEMLP_POLL_INDEXING_STEPSDataTable) As Integer
            Me.Adapter.SelectCommand = Me.CommandCollection(0)
            If (Me.ClearBeforeFill = true) Then
                dataTable.Clear
            End If
            Dim returnValue As Integer = Me.Adapter.Fill(dataTable)
            Return returnValue
        End Function

        Public Overloads Overridable Function Update(ByVal dataTable As MyDataset.TBEMLP_POLL_INDEXING_STEPSDataTable) As Integer
            Return Me.Adapter.Update(dataTable)
        End Function

        Public Overloads Overridable Function Update(ByVal dataSet As MyDataset) As Integer
            Return Me.Adapter.Update(dataSet, "TBEMLP_POLL_INDEXING_STEPS")
        End Function

        Public Overloads Overridable Function Update(ByVal dataRows() As Global.System.Data.DataRow) As Integer
            Return Me.Adapter.Update(dataRows)
        End Function
    End Class

End Namespace
