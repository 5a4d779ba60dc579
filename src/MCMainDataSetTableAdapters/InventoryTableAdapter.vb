Namespace MCMainDataSetTableAdapters

    ''' <summary>
    ''' Fills and saves the Inventory table, connected like Parts_SubsTableAdapter through the
    ''' MCMainConnectionString setting. The command builder derives the commands that Update sends
    ''' from the SELECT.
    ''' </summary>
    Public Class InventoryTableAdapter
        Inherits Global.System.ComponentModel.Component

        ''' <summary>
        ''' Adapter creates this on first use and then reuses it, so Fill and Update share one
        ''' SqlDataAdapter and the commands that its builder derives.
        ''' </summary>
        Private _adapter As Global.System.Data.SqlClient.SqlDataAdapter

        ''' <summary>
        ''' When True, Fill first empties the table, so rows deleted in the database do not stay.
        ''' When False, the fetched rows are merged into the rows already held and matched by the
        ''' UniqueID primary key.
        ''' </summary>
        Public Property ClearBeforeFill() As Boolean = True

        Private ReadOnly Property Adapter() As Global.System.Data.SqlClient.SqlDataAdapter
            Get
                If _adapter Is Nothing Then
                    ' The connection string is read only when the adapter is first made, so a
                    ' later change to the setting does not reach this adapter.
                    _adapter = New Global.System.Data.SqlClient.SqlDataAdapter("SELECT * FROM Inventory", My.MySettings.Default.MCMainConnectionString)
                    ' The builder stays attached to the adapter and writes the INSERT, UPDATE and
                    ' DELETE commands when Update needs them. It can only do so because the SELECT
                    ' returns the table's primary key column.
                    Dim builder As New Global.System.Data.SqlClient.SqlCommandBuilder(_adapter)
                End If
                Return _adapter
            End Get
        End Property

        Public Function Fill(ByVal dataTable As MCMainDataSet.InventoryDataTable) As Integer
            If ClearBeforeFill Then dataTable.Clear()
            ' Returns the number of rows that were added or refreshed from the database.
            Return Adapter.Fill(dataTable)
        End Function

        Public Function Update(ByVal dataTable As MCMainDataSet.InventoryDataTable) As Integer
            ' Sends one command for each added, changed or deleted row and returns how many rows
            ' were sent. A row that the database reports as unaffected raises a
            ' DBConcurrencyException.
            Return Adapter.Update(dataTable)
        End Function
    End Class

    ''' <summary>
    ''' Holds the form's table adapters. Only the members that the designer sets are here; an adapter
    ''' whose class this program does not hold is typed Component, since nothing reads it.
    ''' </summary>
    Public Class TableAdapterManager
        Inherits Global.System.ComponentModel.Component

        Public Enum UpdateOrderOption
            InsertUpdateDelete = 0
            UpdateInsertDelete = 1
        End Enum

        Public Property UpdateOrder() As UpdateOrderOption
        Public Property BackupDataSetBeforeUpdate() As Boolean
        Public Property InventoryTableAdapter() As InventoryTableAdapter
        Public Property Parts_SubsTableAdapter() As Parts_SubsTableAdapter
        Public Property AttachmentsTableAdapter() As Global.System.ComponentModel.Component
        Public Property ContactsTableAdapter() As Global.System.ComponentModel.Component
        Public Property EmployeesTableAdapter() As Global.System.ComponentModel.Component
        Public Property EquipLogTableAdapter() As Global.System.ComponentModel.Component
        Public Property EquipmentTableAdapter() As Global.System.ComponentModel.Component
        Public Property ModSettingsTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_AssetsTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_AssignTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_CompareTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_CostsTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_GroupsTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_MoveTableAdapter() As Global.System.ComponentModel.Component
        Public Property Parts_VendorsTableAdapter() As Global.System.ComponentModel.Component
        Public Property PropertiesTableAdapter() As Global.System.ComponentModel.Component
        Public Property QuickAssignTableAdapter() As Global.System.ComponentModel.Component
        Public Property SpecialTableAdapter() As Global.System.ComponentModel.Component
    End Class
End Namespace
