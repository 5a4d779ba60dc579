Imports System.Data.SqlClient

''' <summary>
''' The data calls of PartsData and the typed Parts_Subs adapter (jobs J19 to J23).
''' </summary>
Public Class DataTests
    ''' <summary>
    ''' xUnit builds a new DataTests for each test, so every test gets its own value from NewLocal
    ''' and two fresh Inventory rows: Hex Bolt in part and Washer in other. Several tests check that
    ''' other's rows survive what is done to part.
    ''' </summary>
    Private ReadOnly local As String = NewLocal()
    Private ReadOnly part As Guid = Add(local, "Inventory", "Description", "Hex Bolt")
    Private ReadOnly other As Guid = Add(local, "Inventory", "Description", "Washer")

    <Fact>
    Public Sub J19_PartsMovementPostsOneRow()
        Assert.Equal("True", Start("PartsMovement", part.ToString(), "Issue", "4", "Bob", "A-100").Trim())
        ' Besides the values passed to PartsMovement, the posted row must carry today's date and
        ' no DocumentID.
        Assert.Equal(1, Count(local, "Parts_Move", "ParentID = @p0 AND ActivityType = 'Issue' AND Qty = 4 AND UserName = 'Bob' AND Account = 'A-100' " &
                                                   "AND Date = @p1 AND DocumentID IS NULL", part, Today))
    End Sub

    <Fact>
    Public Sub J20_EachDeleteRemovesItsRowOnly()
        ' Each entry names the call, its table, the table's key column, and the column that ties
        ' the row to part.
        For Each call_ As String() In {New String() {"DeleteAttachment", "Attachments", "AttachID", "ParentID"},
                                        New String() {"DeletePartGroup", "Parts_Assign", "AssignID", "PartID"},
                                        New String() {"DeletePartsMove", "Parts_Move", "MoveID", "ParentID"},
                                        New String() {"DeletePartsCost", "Parts_Costs", "CostID", "ParentID"}}
            ' Both rows hang under the same part, so the check shows that the call deletes by the
            ' row's own key, not by the parent.
            Dim gone As Guid = Add(local, call_(1), call_(3), part)
            Dim kept As Guid = Add(local, call_(1), call_(3), part)
            Assert.Equal("True", Start(call_(0), gone.ToString()).Trim())
            Assert.Equal(0, Count(local, call_(1), call_(2) & " = @p0", gone))
            Assert.Equal(1, Count(local, call_(1), call_(2) & " = @p0", kept))
        Next
    End Sub

    <Fact>
    Public Sub J21_RangeDeletesIncludeTheEndDate_AndSayFalseWhenNoneIsInRange()
        For Each table As String In {"Parts_Move", "Parts_Costs"}
            For Each day As Integer In {15, 16, 17}
                Add(local, table, "ParentID", part, "Date", New Date(2026, 12, day))
            Next
            Add(local, table, "ParentID", other, "Date", New Date(2026, 12, 1))
            Dim range As String = "DelRange_" & If(table = "Parts_Move", "PartsMove", "PartsCosts")
            ' With rows on the 15th, 16th and 17th, an end date of 12/16/2026 must remove the 15th
            ' and the 16th and leave only the 17th. The row of other, dated the 1st, must stay as
            ' well.
            Assert.Equal("True", Start(range, part.ToString(), "12/16/2026").Trim())
            Assert.Equal(1, Count(local, table, "ParentID = @p0", part))
            Assert.Equal(1, Count(local, table, "ParentID = @p0 AND Date = @p1", part, New Date(2026, 12, 17)))
            Assert.Equal(1, Count(local, table, "ParentID = @p0", other))
            ' On the second run nothing of part is left on or before the 16th, so the call must
            ' answer False.
            Assert.Equal("False", Start(range, part.ToString(), "12/16/2026").Trim())
        Next
    End Sub

    <Fact>
    Public Sub J22_DeletePartRecordRemovesThePartsChildRowsOnly()
        Dim tables As String() = {"Attachments", "Parts_Assign", "Parts_Move", "Parts_Subs", "Parts_Costs", "Parts_Compare"}
        For Each table As String In tables
            ' Parts_Assign ties its rows to a part through PartID; every other table here uses
            ' ParentID.
            Dim parent As String = If(table = "Parts_Assign", "PartID", "ParentID")
            Add(local, table, parent, part)
            Add(local, table, parent, other)
        Next
        Start("DeletePartRecord", part.ToString())
        For Each table As String In tables
            Dim parent As String = If(table = "Parts_Assign", "PartID", "ParentID")
            Assert.Equal({0, 1}, {Count(local, table, parent & " = @p0", part), Count(local, table, parent & " = @p0", other)})
        Next
        ' Both Inventory rows, part and other, must still be there, so the call removes the child
        ' rows and not the part itself.
        Assert.Equal(2, Count(local, "Inventory", "1 = 1"))
    End Sub

    <Fact>
    Public Sub J23_SubstitutesRoundTripThroughTheAdapter()
        Dim adapter As New LanbeRex.MCMainDataSetTableAdapters.Parts_SubsTableAdapter()
        Dim id As Guid = Guid.NewGuid()
        Assert.Equal(1, adapter.Insert(id, part, other, "Washer", "R-9"))
        Dim subs As LanbeRex.MCMainDataSet.Parts_SubsDataTable = adapter.GetData()
        Assert.Equal("Washer", subs.Rows.Find(id)("Description"))
        subs.Rows.Find(id)("Reference") = "R-10"
        Assert.Equal(1, adapter.Update(subs))
        ' The new values come first and the current ones after, so part and other swap places and
        ' R-10 becomes R-11. The Delete below then passes the swapped pair and R-11, the values
        ' the row holds by then.
        Assert.Equal(1, adapter.Update(other, part, "Washer", "R-11", id, part, other, "Washer", "R-10"))
        Dim filled As New LanbeRex.MCMainDataSet()
        adapter.Fill(CType(filled.Tables("Parts_Subs"), LanbeRex.MCMainDataSet.Parts_SubsDataTable))
        Assert.Equal("R-11", filled.Tables("Parts_Subs").Rows.Find(id)("Reference"))
        Assert.Equal(1, adapter.Delete(id, other, part, "Washer", "R-11"))
        Assert.Equal(0, Count(local, "Parts_Subs", "1 = 1"))
    End Sub

    <Fact>
    Public Sub SubsUpdate_FailsOnARowChangedMeanwhile()
        Dim adapter As New LanbeRex.MCMainDataSetTableAdapters.Parts_SubsTableAdapter()
        Dim id As Guid = Add(local, "Parts_Subs", "ParentID", part, "Description", "Washer")
        Dim subs As LanbeRex.MCMainDataSet.Parts_SubsDataTable = adapter.GetData()
        ' The row is changed after GetData filled subs, so the following Update must throw
        ' DBConcurrencyException and leave Reference NULL.
        Sql(local, "UPDATE Parts_Subs SET Description = 'Spring washer'")
        subs.Rows.Find(id)("Reference") = "R-12"
        Assert.Throws(Of DBConcurrencyException)(Function() adapter.Update(subs))
        Assert.Equal(DBNull.Value, Sql(local, "SELECT Reference FROM Parts_Subs"))
    End Sub

    <Fact>
    Public Sub ReportReader_OnNoRowsReturnsNothingAfterItsMessage()
        Using m As New Modals()
            ' A query that matches no rows must give Nothing and leave the expected notice text in
            ' m.Text.
            Assert.Null(LanbeRex.PartsData.rptMainDataReader("SELECT * FROM Inventory WHERE Description = 'none'"))
            Assert.Equal("Create Report" & vbLf & "Insufficient data available to create the report. Action aborted", m.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PostMainChanges_IsFalseOnAMissingTable()
        Dim changes As New LanbeRex.MCMainDataSet()
        Using m As New Modals()
            ' A table name absent from the dataset must give False and a message whose text begins
            ' with Post Main Changes.
            Assert.False(LanbeRex.PartsData.PostMainChanges("Parts_Missing", changes))
            Assert.StartsWith("Post Main Changes", m.Text)
        End Using
    End Sub
End Class
