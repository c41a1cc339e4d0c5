Option Strict Off
Option Explicit On

Imports System.Data

Namespace MyDatasetTableAdapters

    '''<summary>
    '''Saves the changes of every table of MyDataset through its table adapter: added and changed
    '''rows parents first (account, profile, process, working step, indexing step), deleted rows
    '''children first. A table without an adapter is left as it is.
    '''</summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
     Global.System.ComponentModel.ToolboxItem(true)>  _
    Partial Public Class TableAdapterManager
        Inherits Global.System.ComponentModel.Component

        Public Property TBDD_EMAIL_ACCOUNTTableAdapter As TBDD_EMAIL_ACCOUNTTableAdapter
        Public Property TBEMLP_POLL_PROFILESTableAdapter As TBEMLP_POLL_PROFILESTableAdapter
        Public Property TBEMLP_POLL_PROCESSTableAdapter As TBEMLP_POLL_PROCESSTableAdapter
        Public Property TBEMLP_POLL_STEPSTableAdapter As TBEMLP_POLL_STEPSTableAdapter
        Public Property TBEMLP_POLL_INDEXING_STEPSTableAdapter As TBEMLP_POLL_INDEXING_STEPSTableAdapter
        Public Property TBEMLP_HISTORYTableAdapter As TBEMLP_HISTORYTableAdapter
        Public Property TBEMLP_CONFIGTableAdapter As TBEMLP_CONFIGTableAdapter

        Public Overridable Function UpdateAll(ByVal dataSet As MyDataset) As Integer
            If (dataSet Is Nothing) Then
                Throw New Global.System.ArgumentNullException("dataSet")
            End If
            If Not dataSet.HasChanges Then
                Return 0
            End If
            ' Each pair: the table and the Update(rows) of its adapter, parents first.
            Dim tables As New List(Of KeyValuePair(Of DataTable, Func(Of DataRow(), Integer)))
            If (Me.TBDD_EMAIL_ACCOUNTTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBDD_EMAIL_ACCOUNT, AddressOf Me.TBDD_EMAIL_ACCOUNTTableAdapter.Update))
            If (Me.TBEMLP_POLL_PROFILESTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBEMLP_POLL_PROFILES, AddressOf Me.TBEMLP_POLL_PROFILESTableAdapter.Update))
            If (Me.TBEMLP_POLL_PROCESSTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBEMLP_POLL_PROCESS, AddressOf Me.TBEMLP_POLL_PROCESSTableAdapter.Update))
            If (Me.TBEMLP_POLL_STEPSTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBEMLP_POLL_STEPS, AddressOf Me.TBEMLP_POLL_STEPSTableAdapter.Update))
            If (Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBEMLP_POLL_INDEXING_STEPS, AddressOf Me.TBEMLP_POLL_INDEXING_STEPSTableAdapter.Update))
            If (Me.TBEMLP_HISTORYTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBEMLP_HISTORY, AddressOf Me.TBEMLP_HISTORYTableAdapter.Update))
            If (Me.TBEMLP_CONFIGTableAdapter IsNot Nothing) Then tables.Add(Pair(dataSet.TBEMLP_CONFIG, AddressOf Me.TBEMLP_CONFIGTableAdapter.Update))

            Dim result As Integer = 0
            For Each t In tables
                result += t.Value(t.Key.Select(Nothing, Nothing, DataViewRowState.Added Or DataViewRowState.ModifiedCurrent))
            Next
            For i As Integer = tables.Count - 1 To 0 Step -1
                result += tables(i).Value(tables(i).Key.Select(Nothing, Nothing, DataViewRowState.Deleted))
            Next
            Return result
        End Function

        Private Shared Function Pair(ByVal table As DataTable, ByVal update As Func(Of DataRow(), Integer)) As KeyValuePair(Of DataTable, Func(Of DataRow(), Integer))
            Return New KeyValuePair(Of DataTable, Func(Of DataRow(), Integer))(table, update)
        End Function
    End Class

End Namespace
