Imports System.IO
Imports System.Reflection

''' <summary>
''' The Inventory Transfer window (jobs J1 to J10), driven through its controls and ribbon items.
''' </summary>
Public Class WindowTests
    Implements IDisposable

    ''' <summary>
    ''' NewLocal points the program's main connection at this catalog, so the window's local side
    ''' reads it.
    ''' </summary>
    Private ReadOnly local As String = NewLocal()
    ''' <summary>
    ''' The remote catalog is reached only through the window's connection box; nothing points the
    ''' program's setting at it.
    ''' </summary>
    Private ReadOnly remote As String = NewCatalog()
    Private ReadOnly part As Guid = Add(local, "Inventory", "Description", "Hex Bolt", "Reference", "R-8", "Manufacturer", "Acme",
                                        "PartNo", "PN-8", "InStockQty", 25, "UnitType", "Each", "Location", "Main Store")
    ''' <summary>
    ''' This part shares the local part's number but has a different description and reference. A
    ''' part-number search therefore finds it, while a description or reference search does not.
    ''' </summary>
    Private ReadOnly remotePart As Guid = Add(remote, "Inventory", "Description", "Bolt M8", "Reference", "RR-8", "Manufacturer", "Acme",
                                              "PartNo", "PN-8", "InStockQty", 5, "UnitType", "Box", "Location", "Remote Store")
    ''' <summary>
    ''' Set by Open or by J1's answer, and disposed in Dispose.
    ''' </summary>
    Private w As frmTransfer

    ''' <summary>Opens the window on the local part, as the start does, without waiting for it.</summary>
    Private Function Open() As frmTransfer
        w = New frmTransfer()
        ' LoadandConnect fills the local fields before Show. Show is not modal, so Modals never
        ' sees this window.
        w.LoadandConnect(part)
        w.Show()
        Return w
    End Function

    Private Function RemoteFields() As String
        Return String.Join("|", w.txtRemDecription.Text, w.txtRemReference.Text, w.txtRemManufactuer.Text, w.txtRemPartNo.Text,
                           w.txtRemInStock.Text, w.txtRemUnitType.Text)
    End Function

    Private Function Stock(ByVal conn As String, ByVal id As Guid) As Double
        Return CDbl(Sql(conn, "SELECT InStockQty FROM Inventory WHERE UniqueID = @p0", id))
    End Function

    ''' <summary>Searches the remote catalog, then performs a transfer of the amount.</summary>
    Private Function Transfer(ByVal direction As Integer, ByVal amount As String, Optional ByVal search As Boolean = True) As String
        ' The open window is reused, so a second transfer in the same test runs on the same form.
        If w Is Nothing Then Open()
        ' Only an empty box is filled, so a test that set its own connection beforehand keeps it.
        If w.txtConnection.Text = "" Then w.txtConnection.Text = remote
        Using m As New Modals()
            If search Then w.btnSearch.PerformClick()
            ' Index 0 moves stock from local to remote and index 1 moves it back, as J7's stock
            ' counts show.
            w.cboTransferType.SelectedIndex = direction
            w.calTranferAmt.Text = amount
            w.btnPerformTransfer.PerformClick()
            ' Returns every message seen during the search and transfer, one window a line.
            Return m.Text
        End Using
    End Function

    ''' <summary>An answer that picks this file in the program's open or save dialog.</summary>
    Private Shared Function Choose(ByVal dialog As FileDialog, ByVal file As String) As Func(Of Form, Boolean)
        ' Reads a non-public instance field, by the name given, from the class the dialog's type
        ' derives from.
        Dim field = Function(name As String) dialog.GetType().BaseType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)
        Return Function(f)
                   ' Any other modal gets False here and is cancelled by Modals.
                   If f IsNot field("form") Then Return False
                   CType(field("fileNameComboBox"), ComboBox).Text = file
                   CType(field("openSaveButton"), Button).PerformClick()
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub J1_StartOpensTheWindowOnThePart()
        ' Clearing the saved default leaves the connection box empty, which the last, empty field
        ' of the expected string checks.
        SaveSetting("MCSQL", "Connection", "Default", "")
        Dim shown As String = ""
        ' Start opens the window modally, so Modals hands it to this answer, which reads the
        ' fields and then closes the window through the ribbon.
        Using m As New Modals(Function(f)
                                  w = CType(f, frmTransfer)
                                  shown = String.Join("|", w.txtLocalDescription.Text, w.txtLocalReference.Text, w.txtLocalManufacturer.Text,
                                                      w.txtLocalPartNo.Text, w.txtLocalInStock.Text, w.txtLocalUnitType.Text, w.txtConnection.Text)
                                  Modals.Click(w, "Close")
                                  Return True
                              End Function)
            Start(part.ToString())
        End Using
        Assert.Equal("Hex Bolt|R-8|Acme|PN-8|25|Each|", shown)
    End Sub

    <Fact>
    Public Sub J2_ConnectionDialogFillsTheBox()
        Open()
        Using m As New Modals(Function(f)
                                  Modals.Find(f, "txtServer").Text = "localhost"
                                  Modals.Find(f, "txtDatabase").Text = "Remote1"
                                  Modals.Find(f, "txtUser").Text = "mc"
                                  Modals.Find(f, "txtPassword").Text = "pw"
                                  CType(Modals.Find(f, "btnOK"), Button).PerformClick()
                                  Return True
                              End Function)
            Modals.Click(w, "Set Remote Connection")
        End Using
        ' The connection string is built from the four boxes in this order.
        Assert.Equal("Data Source=localhost;Initial Catalog=Remote1;User ID=mc;Password=pw", w.txtConnection.Text)
    End Sub

    <Fact>
    Public Sub J3_SaveWritesTheTrimmedConnection()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".ctx")
        ' The leading and trailing spaces must be trimmed before saving.
        Open().txtConnection.Text = "  " & remote & " "
        Using m As New Modals(Choose(w.SaveFileDialog1, file))
            Modals.Click(w, "Save Current Connection")
        End Using
        ' UTF8.GetBytes emits no byte order mark, so the file must hold exactly the connection
        ' text, with no newline.
        Assert.Equal(Text.Encoding.UTF8.GetBytes(remote), IO.File.ReadAllBytes(file))
    End Sub

    <Fact>
    Public Sub J4_OpenPutsTheSavedConnectionInTheBox_AndNoKeepsAFilledBox()
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllText(file, remote)
        ' With an empty box, the file is read without any overwrite question.
        Open().txtConnection.Text = ""
        Using m As New Modals(Choose(w.OpenFileDialog1, file))
            Modals.Click(w, "Open Saved Connection")
        End Using
        Assert.Equal(remote, w.txtConnection.Text)

        w.txtConnection.Text = "kept"
        Dim pick As Func(Of Form, Boolean) = Choose(w.OpenFileDialog1, file)
        ' The file dialog is answered by pick, and any other modal, here the overwrite question,
        ' gets No.
        Using m As New Modals(Function(f) pick(f) OrElse Answer(f, DialogResult.No))
            Modals.Click(w, "Open Saved Connection")
            Assert.Contains("Open Connection" & vbLf & "Do you want to overwrite the existing connection?", m.Seen)
        End Using
        Assert.Equal("kept", w.txtConnection.Text)
    End Sub

    Private Shared Function Answer(ByVal f As Form, ByVal result As DialogResult) As Boolean
        ' Setting DialogResult closes the modal form, and returning True keeps Modals from
        ' cancelling it.
        f.DialogResult = result
        Return True
    End Function

    <Fact>
    Public Sub J5_DefaultConnectionOpensWithTheNextWindow()
        Open().txtConnection.Text = remote
        ' Saving the default must make a new window start with that connection already in its box.
        Modals.Click(w, "Set Current as Default")
        Dim other As New frmTransfer()
        other.LoadandConnect(part)
        ' The setting is cleared before the assertion so later tests start without it; the box was
        ' already filled by LoadandConnect.
        SaveSetting("MCSQL", "Connection", "Default", "")
        Assert.Equal(remote, other.txtConnection.Text)
    End Sub

    <Fact>
    Public Sub J6_SearchShowsTheRemoteMatch()
        Open().txtConnection.Text = remote
        w.btnSearch.PerformClick()
        Assert.Equal("Bolt M8|RR-8|Acme|PN-8|5|Box", RemoteFields())
    End Sub

    <Fact>
    Public Sub FindMatch_EachFieldReadsItsOwnColumn_NoMatchSaysSo_AndAQueryErrorIsShown()
        Add(remote, "Inventory", "Description", "Hex Bolt", "PartNo", "D-1", "InStockQty", 1)
        Add(remote, "Inventory", "Reference", "R-8", "PartNo", "R-1", "InStockQty", 2)
        Open().txtConnection.Text = remote
        Dim found As New List(Of String)
        ' Index 0 searches by part number, 1 by description and 2 by reference. Each reaches a
        ' different remote row: PN-8, then D-1 (description Hex Bolt), then R-1 (reference R-8).
        For index As Integer = 0 To 2
            w.cboSearchField.SelectedIndex = index
            w.btnSearch.PerformClick()
            found.Add(w.txtRemPartNo.Text)
        Next
        Assert.Equal({"PN-8", "D-1", "R-1"}, found)

        Sql(remote, "DELETE FROM Inventory")
        ' With no rows, the description field says so and the other fields are blank.
        w.btnSearch.PerformClick()
        Assert.Equal("No matching record found|||||", RemoteFields())

        ' Dropping the table makes the search query fail. Its error box is titled "Open Data
        ' Reader", and every remote field is left blank.
        Sql(remote, "DROP TABLE Inventory")
        Using m As New Modals()
            w.btnSearch.PerformClick()
            Assert.StartsWith("Open Data Reader", m.Text)
        End Using
        Assert.Equal("|||||", RemoteFields())
    End Sub

    <Fact>
    Public Sub Search_WithoutConnectionWarnsAndSearchesNothing()
        Open().txtRemPartNo.Text = "before"
        Using m As New Modals()
            w.btnSearch.PerformClick()
            Assert.Equal("Find Match" & vbLf & "There is no connection setup. Action aborted", m.Text)
        End Using
        ' Without a connection, the search returns before touching the remote fields.
        Assert.Equal("before", w.txtRemPartNo.Text)
    End Sub

    <Fact>
    Public Sub J7_TransferMovesStockBothWaysAndLogsEachSide()
        ' Fractional stock shows the amount is added and subtracted as a decimal: 25.5 − 3 = 22.5
        ' and 5.5 + 3 = 8.5.
        Sql(local, "UPDATE Inventory SET InStockQty = 25.5")
        Sql(remote, "UPDATE Inventory SET InStockQty = 5.5")
        Assert.Contains("Transfer is complete", Transfer(0, "3"))
        Assert.Equal({22.5, 8.5}, {Stock(local, part), Stock(remote, remotePart)})
        Assert.Equal("8.5", w.txtRemInStock.Text)
        ' Both log rows carry the remote part's location as UserName, whichever side they are
        ' written on.
        Assert.Equal(1, Count(local, "Parts_Move", "ParentID = @p0 AND ActivityType = 'Transfer Out' AND Qty = 3 AND UserName = 'Remote Store'", part))
        Assert.Equal(1, Count(remote, "Parts_Move", "ParentID = @p0 AND ActivityType = 'Transfer In' AND Qty = 3 AND UserName = 'Remote Store'", remotePart))

        ' The reverse move gives 22.5 + 2 = 24.5 locally and 8.5 − 2 = 6.5 remotely.
        Transfer(1, "2")
        Assert.Equal({24.5, 6.5}, {Stock(local, part), Stock(remote, remotePart)})
        Assert.Equal(1, Count(local, "Parts_Move", "ParentID = @p0 AND ActivityType = 'Transfer In' AND Qty = 2 AND UserName = 'Remote Store'", part))
        Assert.Equal(1, Count(remote, "Parts_Move", "ParentID = @p0 AND ActivityType = 'Transfer Out' AND Qty = 2", remotePart))
    End Sub

    <Fact>
    Public Sub Transfer_RefusesAmountUnderOne_NoRemoteRecord_AndTheSameConnection()
        ' Without a search there is no remote record yet, so the transfer is refused as not
        ' connected.
        Assert.Contains("not connected to a remote database", Transfer(0, "3", search:=False))
        ' An amount of 0.4 is under one, so it is refused.
        Assert.Contains("can not be less than one", Transfer(0, "0.4"))
        ' Searching by description finds nothing, since the remote part's description differs from
        ' the local one.
        w.cboSearchField.SelectedIndex = 1
        Assert.Contains("no matching record was found", Transfer(0, "3"))
        w.cboSearchField.SelectedIndex = 0
        ' Pointing the box at the local catalog makes source and destination the same.
        w.txtConnection.Text = local
        Assert.Contains("The source and designation connections are the same", Transfer(0, "3"))
        ' None of the refused transfers changed either stock or wrote a log row.
        Assert.Equal({25.0, 5.0}, {Stock(local, part), Stock(remote, remotePart)})
        Assert.Equal(0, Count(local, "Parts_Move", "1 = 1") + Count(remote, "Parts_Move", "1 = 1"))
    End Sub

    <Fact>
    Public Sub Transfer_LeavesLocalStockWhenTheRemoteUpdateFails()
        ' A NULL remote stock makes the remote update fail.
        Sql(remote, "UPDATE Inventory SET InStockQty = NULL")
        Dim shown As String = Transfer(0, "3")
        Assert.StartsWith("Update Remote (Save)", shown)
        Assert.DoesNotContain("Transfer is complete", shown)
        ' The local stock and log stay as they were when the remote update fails.
        Assert.Equal(25.0, Stock(local, part))
        Assert.Equal(0, Count(local, "Parts_Move", "1 = 1"))
    End Sub

    <Fact>
    Public Sub J8_ReportShowsBothCompaniesTheItemAndTheQuantity()
        ' Each side's company and city show on the report as "Company / City,".
        Sql(local, "INSERT INTO MainSettings (Company, City) VALUES (@p0, @p1)", "Local Co", "Leeds")
        Sql(remote, "INSERT INTO MainSettings (Company, City) VALUES (@p0, @p1)", "Remote Co", "York")
        ' Two connections at most: a report that left one open would leave the next without one.
        LanbeRex.My.MySettings.Default("MCMainConnectionString") = local & ";Max Pool Size=2"
        Open().txtConnection.Text = remote
        w.calTranferAmt.Text = "4"
        Using m As New Modals()
            ' Clicking twice opens two report windows, both recorded and cancelled by Modals.
            Modals.Click(w, "Report")
            Modals.Click(w, "Report")
            Assert.Equal(2, m.Seen.Count)
            Assert.Contains("Company Tranferred From:|Company Tranferred To:", m.Rows)
            Assert.Contains("Local Co / Leeds,|Remote Co / York,", m.Rows)
            Assert.Contains("Description:|Hex Bolt", m.Rows)
            Assert.Contains("Quantity Transferred|4", m.Rows)
        End Using
    End Sub

    <Fact>
    Public Sub J9_MailReportAttachesTheExportedSlip()
        ' A fresh folder keeps this test's mail files apart from those of other tests.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Environment.CurrentDirectory = folder
        ' The variable is set to the same folder, where the test then looks for the .eml file.
        Environment.SetEnvironmentVariable("SSTMAIL_PICKUP", folder)
        Open().txtConnection.Text = remote
        Using m As New Modals(Function(f)
                                  ' The answer sends from the mail window that opens.
                                  CType(Modals.Find(f, "btnSend"), Button).PerformClick()
                                  Return True
                              End Function)
            Modals.Click(w, "Mail Report")
        End Using
        ' Path.Combine returns its second argument unchanged when that argument is rooted, so this
        ' reads the fixed absolute path.
        Assert.Contains("Hex Bolt", IO.File.ReadAllText(Path.Combine(folder, "C:\Maintenance Coordinator NET\TranReport.pdf")))
        ' Single requires exactly one mail file in the folder.
        Dim mail As String = IO.File.ReadAllText(Directory.GetFiles(folder, "*.eml").Single())
        Assert.Contains("Subject: Inventory Transfer", mail)
        Assert.Contains("TranReport.pdf", mail)
    End Sub

    <Fact>
    Public Sub J10_CloseHidesWithCancel()
        Open()
        ' Close must hide the window and leave its result as Cancel.
        Modals.Click(w, "Close")
        Assert.False(w.Visible)
        Assert.Equal(DialogResult.Cancel, w.DialogResult)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' w is Nothing in tests that never opened a window.
        If w IsNot Nothing Then w.Dispose()
    End Sub
End Class
