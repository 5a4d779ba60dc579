''' <summary>
''' The typed DataSet of the main database in its plainest form: the tables that this program fills
''' and posts, each with the columns of its database table and its primary key.
''' </summary>
Public Class MCMainDataSet
    Inherits DataSet

    Public Sub New()
        DataSetName = "MCMainDataSet"
        Tables.Add(New InventoryDataTable())
        Tables.Add(New Parts_MoveDataTable())
        Tables.Add(New Parts_SubsDataTable())
    End Sub

    Public ReadOnly Property Inventory() As InventoryDataTable
        Get
            Return CType(Tables("Inventory"), InventoryDataTable)
        End Get
    End Property

    ''' <summary>
    ''' Adds the columns given as name and type pairs. The first one is the primary key.
    ''' </summary>
    Private Shared Sub AddColumns(ByVal table As DataTable, ByVal ParamArray columns() As Object)
        For i As Integer = 0 To columns.Length - 1 Step 2
            table.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
        table.PrimaryKey = New DataColumn() {table.Columns(0)}
    End Sub

    Public Class InventoryDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Inventory")
            AddColumns(Me, "UniqueID", GetType(Guid), "PartNo", GetType(String), "Description", GetType(String),
                       "Reference", GetType(String), "Manufacturer", GetType(String), "Vendor", GetType(String),
                       "Location", GetType(String), "StorageLocation", GetType(String), "UnitPrice", GetType(Decimal),
                       "Specs", GetType(String), "InStockQty", GetType(Double), "MinLevel", GetType(Double),
                       "MaxLevel", GetType(Double), "ReorderQty", GetType(Double), "UnitType", GetType(String),
                       "ItemUnit", GetType(Double), "OnOrder", GetType(Boolean), "Selected", GetType(Boolean),
                       "Barcode", GetType(Byte()))
        End Sub
    End Class

    Public Class Parts_MoveDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Parts_Move")
            AddColumns(Me, "MoveID", GetType(Guid), "ParentID", GetType(Guid), "ActivityType", GetType(String),
                       "UserName", GetType(String), "Date", GetType(Date), "DocumentID", GetType(Guid),
                       "Account", GetType(String), "Qty", GetType(Double))
        End Sub
    End Class

    Public Class Parts_SubsDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Parts_Subs")
            AddColumns(Me, "UniqueID", GetType(Guid), "ParentID", GetType(Guid), "SubID", GetType(Guid),
                       "Description", GetType(String), "Reference", GetType(String))
        End Sub
    End Class
End Class
