Imports System.Drawing
Imports System.IO

''' <summary>
''' The label sheets (jobs J17 and J18), run from the start, read from the preview's cells.
''' </summary>
Public Class LabelTests
    ''' <summary>
    ''' Field initializers run for each test's instance, so every test gets a new catalog. NewLocal
    ''' also points the program's main connection setting at that catalog, so the label dialog and
    ''' its preview read the rows added here.
    ''' </summary>
    Private ReadOnly local As String = NewLocal()

    ''' <summary>
    ''' A blank 8 by 4 PNG is enough, since the sheet shows any picture only as "[image]".
    ''' </summary>
    Private Shared Function Barcode() As Byte()
        Using picture As New Bitmap(8, 4), stream As New MemoryStream()
            picture.Save(stream, Imaging.ImageFormat.Png)
            Return stream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' The reference and part number are built from the description, so Part("Bolt", ...) gives
    ''' R-Bolt and PN-Bolt, which the expected label text relies on; selected decides whether
    ''' different-labels printing picks the row.
    ''' </summary>
    Private Function Part(ByVal description As String, ByVal selected As Boolean) As Guid
        Return Add(local, "Inventory", "Description", description, "Reference", "R-" & description, "PartNo", "PN-" & description,
                   "Manufacturer", "Acme", "Selected", selected, "Barcode", Barcode())
    End Function

    ''' <summary>Positions (row, column) of the sheet's non-empty cells, as "row,column=text".</summary>
    Private Shared Function Filled(ByVal m As Modals) As List(Of String)
        Dim cells As New List(Of String)
        Dim sheet As String()() = m.Sheet
        For r As Integer = 0 To sheet.Length - 1
            For c As Integer = 0 To sheet(r).Length - 1
                ' Cells holding only spaces are skipped, and positions are zero-based indexes into
                ' Sheet, so "17,1" is the eighteenth row's second cell.
                If sheet(r)(c).Trim() <> "" Then cells.Add(r & "," & c & "=" & sheet(r)(c).Trim())
            Next
        Next
        Return cells
    End Function

    ''' <summary>Prints labels for the part through the label dialog with these choices.</summary>
    Private Function Labels(ByVal part As Guid, ByVal sheet As String, ByVal allSame As Boolean, ByVal first As Integer,
                            Optional ByVal fill As Boolean = False, Optional ByVal clear As Boolean = False) As Modals
        Using m As New Modals(Function(f)
                                    ' Any modal without the sheet choices, such as the preview
                                    ' that follows, returns False here. Modals then records and
                                    ' cancels it, and Sheet later reads that preview as the last
                                    ' window seen.
                                    If f.Controls.Find("rad10per", True).Length = 0 Then Return False
                                    ' The sheet argument picks the radio button by suffix, so
                                    ' "10per" checks rad10per.
                                    CType(Modals.Find(f, "rad" & sheet), RadioButton).Checked = True
                                    CType(Modals.Find(f, "chkAllSame"), CheckBox).Checked = allSame
                                    CType(Modals.Find(f, "nudFirst"), NumericUpDown).Value = first
                                    CType(Modals.Find(f, "chkFillSheet"), CheckBox).Checked = fill
                                    CType(Modals.Find(f, "chkClearSelected"), CheckBox).Checked = clear
                                    ' Returning True after the click keeps Modals from cancelling
                                    ' the dialog.
                                    CType(Modals.Find(f, "btnOK"), Button).PerformClick()
                                    Return True
                                End Function)
            ' Returning inside Using disposes m, which only stops its timer; Seen keeps every
            ' window recorded while Start ran.
            Start("PrintLabels", part.ToString())
            Return m
        End Using
    End Function

    <Fact>
    Public Sub J17_PrintLabelPlacesTheLabelAtItsPosition()
        Using m As New Modals()
            ' Position 3 lands at row 17, column 1, and no other cell is filled.
            Start("PrintLabel", "0", "3", "Shelf A")
            Assert.Equal({"17,1=Shelf A"}, Filled(m))
        End Using
    End Sub

    <Fact>
    Public Sub PrintAllFillsEveryPosition_AndANumberOnlyItsOwn()
        Using m As New Modals()
            Start("PrintLabel", "0", "Print All", "Shelf A")
            ' Print All fills columns 1 and 11 on five rows. The text is cut off so that only
            ' positions are compared.
            Assert.Equal({"4,1", "4,11", "17,1", "17,11", "30,1", "30,11", "44,1", "44,11", "57,1", "57,11"},
                         Filled(m).Where(Function(cell) cell.EndsWith("=Shelf A")).Select(Function(cell) cell.Split("="c)(0)))
        End Using

        ' On the 30-per sheet, one like label from position 14 fills only the image cell at row
        ' 27, column 8.
        Assert.Equal({"27,8=[image]"}, Filled(Labels(Part("Bolt", False), "30per", True, 14)))
    End Sub

    <Fact>
    Public Sub J18_LikeLabelsShowTheCurrentPartFromTheFirstPosition()
        ' Positions count across, then down, so on the 10-per sheet positions 9 and 10 are the two
        ' cells of the last row. Filling from 9 prints the current part twice, its image three
        ' rows above its text.
        Dim m As Modals = Labels(Part("Bolt", False), "10per", True, 9, fill:=True)
        Assert.Equal({"54,1=[image]", "54,11=[image]",
                      "57,1=Item: Bolt / Reference: R-Bolt / Part No: PN-Bolt / Company: Acme",
                      "57,11=Item: Bolt / Reference: R-Bolt / Part No: PN-Bolt / Company: Acme"}, Filled(m))
    End Sub

    <Fact>
    Public Sub DifferentLabelsStopAtTheSheetsEnd_AndClearThePrintedParts()
        Dim current As Guid = Part("Nut", False)
        For Each name As String In {"Cog", "Axle", "Bolt"}
            Part(name, True)
        Next
        ' Only two positions remain from 9, so Axle and Bolt are printed and Cog, added first, is
        ' not. Nut is the current part but isn't selected.
        Dim m As Modals = Labels(current, "10per", False, 9, clear:=True)
        Assert.Equal({"54,1=[image]", "54,11=[image]",
                      "57,1=Item: Axle / Reference: R-Axle / Part No: PN-Axle / Company: Acme",
                      "57,11=Item: Bolt / Reference: R-Bolt / Part No: PN-Bolt / Company: Acme"}, Filled(m))
        ' Clearing applies only to the printed parts, so Cog is the one row still selected.
        Assert.Equal("Cog", Sql(local, "SELECT Description FROM Inventory WHERE Selected = 'True'"))

        Sql(local, "UPDATE Inventory SET Selected = 'False'")
        m = Labels(current, "10per", False, 1)
        ' The two windows seen are the label dialog and the message that nothing is selected.
        Assert.Equal(2, m.Seen.Count)
        Assert.Contains("Print Labels" & vbLf & "There are no records selected to print. Action could not be completed.", m.Seen)
    End Sub
End Class
