''' <summary>
''' The parts reports (jobs J11 to J16), run from the start, read from their preview or printout.
''' </summary>
Public Class ReportTests
    ''' <summary>
    ''' Each test instance gets a new catalog, and NewLocal points the program's main connection at
    ''' it, so the reports read the rows added here.
    ''' </summary>
    Private ReadOnly local As String = NewLocal()
    ''' <summary>
    ''' Initializers run in declaration order, so local exists before this row is added. Its numbers
    ''' feed the expected rows: for example, 25 on hand at 1.25 gives an extended cost of 31.25.
    ''' </summary>
    Private ReadOnly part As Guid = Add(local, "Inventory", "Description", "Hex Bolt", "Reference", "R-8", "Manufacturer", "Acme",
                                        "PartNo", "PN-8", "Vendor", "Fasteners Ltd", "InStockQty", 25, "MinLevel", 5, "MaxLevel", 50,
                                        "ReorderQty", 20, "UnitPrice", 1.25, "UnitType", "Each", "StorageLocation", "Bin 4", "OnOrder", True)

    Private Function Preview(ByVal ParamArray args() As String) As Modals
        ' Returning inside Using stops the timer through Dispose, but Seen, and so Rows, keep
        ' every window recorded while Start ran.
        Using m As New Modals()
            Start(args)
            Return m
        End Using
    End Function

    <Fact>
    Public Sub J11_InventoryItemShowsItsSectionsAndSpecialGroups()
        For Each group As String In {"Electrical", "Mechanical"}
            ' Both group rows hang on the part through ParentUID. Only Title1 has a value, which
            ' shows as the row "Voltage|240".
            Add(local, "Special", "ParentUID", part, "GroupName", group, "Title1", "Voltage", "Field1", "240", "Title2", "T2", "Title3", "T3",
                "Title4", "T4", "Title5", "T5", "Title6", "T6", "Title7", "T7", "Title8", "T8")
        Next
        ' Rows drops empty cells and joins the rest with "|", so a label and its value show as
        ' "Description:|Hex Bolt".
        Dim rows As List(Of String) = Preview("PrintInventoryItem", part.ToString()).Rows
        For Each row As String In {"General Information", "Description:|Hex Bolt", "Unit Price:|$1.25", "Inventory Information",
                                   "Quantity In Stock|25.00", "Electrical", "Mechanical", "Voltage|240"}
            Assert.Contains(row, rows)
        Next
        ' With "False" as the third argument no window opens, as the later empty Seen checks show.
        ' The printout is instead the console text that Start captures, and a fourth argument
        ' "True" must not change it.
        Dim printed As String = Start("PrintInventoryItem", part.ToString(), "False")
        Assert.Contains("Storage Location: |  |  | Bin 4", printed)
        Assert.Equal(printed, Start("PrintInventoryItem", part.ToString(), "False", "True"))

        ' Two connections at most: a run that left one open would leave the next without one.
        LanbeRex.My.MySettings.Default("MCMainConnectionString") = local & ";Max Pool Size=2"
        For run As Integer = 1 To 2
            ' Any error box a run raised would land in Seen, so an empty list means both runs got
            ' a connection.
            Assert.Empty(Preview("PrintInventoryItem", part.ToString(), "False").Seen)
        Next
    End Sub

    <Fact>
    Public Sub J12_InventoryReportHasOneRowAPart()
        ' The washer lacks reference, manufacturer, levels and price. Because Rows drops its empty
        ' cells, its row is shorter than the header.
        Add(local, "Inventory", "Description", "Washer", "PartNo", "PN-9", "InStockQty", 3)
        Dim rows As List(Of String) = Preview("InventoryReport", "SELECT UniqueID FROM Inventory ORDER BY PartNo", "Stock").Rows
        Assert.Contains("Reference|Description|Part No|On Hand|Max Level|Min Level|Order Qty|Unit Cost|Extended Cost|Storage", rows)
        ' Extended cost is on hand times unit cost: 25 × 1.25 = 31.25.
        Assert.Contains("R-8|Hex Bolt / Acme|PN-8|25.0|50.0|5.0|20.0|1.25|31.25|Bin 4", rows)
        Assert.Contains("Washer|PN-9|3.0|0|0|0|0|0", rows)
    End Sub

    <Fact>
    Public Sub ExtendedCost_UsesTheOnHandQuantity_AndZeroForNoPrice()
        ' Deleting the class's part leaves only these three rows in the report.
        Sql(local, "DELETE FROM Inventory")
        Add(local, "Inventory", "PartNo", "A", "InStockQty", 2.5, "UnitPrice", 4)
        Add(local, "Inventory", "PartNo", "B", "InStockQty", 3.5, "UnitPrice", 4)
        Add(local, "Inventory", "PartNo", "C", "InStockQty", 3, "UnitPrice", 0)
        Dim rows As List(Of String) = Preview("InventoryReport", "SELECT UniqueID FROM Inventory ORDER BY PartNo").Rows
        ' A gives 2.5 × 4 = 10.00 and B gives 3.5 × 4 = 14.00, while C, priced 0, shows an
        ' extended cost of 0 rather than 0.00.
        Assert.Contains("A|2.5|0|0|0|4.00|10.00", rows)
        Assert.Contains("B|3.5|0|0|0|4.00|14.00", rows)
        Assert.Contains("C|3.0|0|0|0|0.00|0", rows)
    End Sub

    <Fact>
    Public Sub InventoryReport_OnBlankSqlOpensNothing()
        ' A blank statement must open no window at all, not even an error.
        Assert.Empty(Preview("InventoryReport", " ").Seen)
    End Sub

    <Fact>
    Public Sub J13_WizardReportShowsVendorAndOnOrderForOnOrderPartsOnly()
        ' OnOrder False leaves the washer's vendor and On Order cells empty, so both drop out of
        ' its row.
        Add(local, "Inventory", "Description", "Washer", "PartNo", "PN-9", "InStockQty", 3, "OnOrder", False)
        Dim rows As List(Of String) = Preview("WizardReport", "SELECT UniqueID FROM Inventory ORDER BY PartNo").Rows
        Assert.Contains("Reference|Description|Part No|Vendor|On Hand|Max Level|Min Level|Order Qty|Unit Cost|Storage|On Order", rows)
        Assert.Contains("R-8|Hex Bolt / Acme|PN-8|Fasteners Ltd|25.0|50.0|5.0|20.0|1.25|Bin 4|Yes", rows)
        Assert.Contains("Washer|PN-9|3.0|0|0|0|0", rows)
    End Sub

    <Fact>
    Public Sub WizardReport_OverNoRowsShowsNoReport()
        ' A query matching no rows yields one message and no report.
        Dim m As Modals = Preview("WizardReport", "SELECT UniqueID FROM Inventory WHERE PartNo = 'none'")
        Assert.Equal({"Create Report" & vbLf & "Insufficient data available to create the report. Action aborted"}, m.Seen)
    End Sub

    <Fact>
    Public Sub J14_GroupsReportListsTheGroupsParts()
        Add(local, "Inventory", "Description", "Washer", "PartNo", "PN-9")
        Add(local, "Parts_Assign", "PartID", part)
        ' PartID is aliased to UniqueID, the column the other report queries select. Only the
        ' assigned part appears, so the washer doesn't.
        Dim rows As List(Of String) = Preview("GroupsReport", "SELECT PartID AS UniqueID FROM Parts_Assign", "Group A").Rows
        Assert.Contains("R-8|Hex Bolt / Acme|PN-8|Fasteners Ltd|25.0|50.0|5.0|20.0|1.25|Bin 4|Yes", rows)
        Assert.DoesNotContain(rows, Function(row) row.Contains("Washer"))
    End Sub

    <Fact>
    Public Sub J15_MovementReportHasOneRowAMovement()
        Add(local, "Parts_Move", "ParentID", part, "Date", New Date(2026, 3, 5), "ActivityType", "Issue", "Qty", 2, "UserName", "Bob", "Account", "A-100")
        ' The selected columns line up with the report's headers in order, and the quantity 2
        ' shows as 2.00.
        Dim rows As List(Of String) = Preview("MovementReport", "SELECT m.Date, i.Description, m.ActivityType, m.Qty, m.UserName, m.Account, i.Reference " &
                                              "FROM Parts_Move m JOIN Inventory i ON i.UniqueID = m.ParentID").Rows
        Assert.Contains("Date|Description|Activity|Quantity|Checked Out By|Account|Reference", rows)
        Assert.Contains("3/5/2026|Hex Bolt|Issue|2.00|Bob|A-100|R-8", rows)
    End Sub

    <Fact>
    Public Sub J16_CheckoutReportPricesEachCheckout()
        Add(local, "Parts_Move", "ParentID", part, "Date", New Date(2026, 3, 5), "ActivityType", "Checkout", "Qty", 3, "UserName", "Bob", "Account", "A-100")
        Add(local, "Parts_Move", "ParentID", part, "Date", New Date(2026, 3, 6), "ActivityType", "Checkout", "Qty", 2.4, "UserName", "Bob", "Account", "A-100")
        Dim rows As List(Of String) = Preview("CheckoutReport", "SELECT m.Date, m.Qty, i.Reference, i.Description, i.PartNo, m.Account AS XAcct, " &
                                              "m.ActivityType, m.UserName, i.UnitPrice FROM Parts_Move m JOIN Inventory i ON i.UniqueID = m.ParentID").Rows
        ' Each checkout is priced on its own row: 3 × 1.25 = 3.75 and 2.4 × 1.25 = 3.00.
        Assert.Contains("3/5/2026|3.0|R-8|Hex Bolt|PN-8|A-100|Checkout|Bob|1.25|3.75", rows)
        Assert.Contains("3/6/2026|2.4|R-8|Hex Bolt|PN-8|A-100|Checkout|Bob|1.25|3.00", rows)
    End Sub
End Class
