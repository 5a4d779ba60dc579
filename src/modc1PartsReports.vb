' Builds printable C1PrintDocument reports about inventory parts from SQL Server data and hands
' each finished document to the sstPreview viewer to preview, print or export. Each public method
' runs a query and creates a document through rptBasicSettings, then adds content through private
' helpers. Single-part reports add titled sections of label/value rows. List reports walk a result
' set and fill one RenderTable, writing a repeating header row at index 0 on the first record and
' data rows from index 1. ShowPartRow and ShowWizRow look up each part again on their own
' connection, so the caller's reader stays open while rows are built, and the public methods close
' their readers before the viewer is called.
Imports C1.C1Preview
Imports System.Data.SqlClient

Module modc1PartsReports
    ''' <summary>
    ''' Nine slots, because VB's upper bound of 8 gives indexes 0 to 8. GetUserFields stores
    ''' UserGroup at index 0 and User1 to User8 at indexes 1 to 8. The array is module-level, so it
    ''' keeps the values from the last successful read until the next one overwrites them.
    ''' </summary>
    Dim UserFields(8) As String
    ''' <summary>
    ''' Returns a fresh document with the shared page frame. The title is right-aligned in the page
    ''' header above a rule, the page counter is right-aligned in the footer below a rule, and
    ''' orientation comes from oLandscape. Callers add their own content to doc.Body afterwards, and
    ''' the frame repeats on every page they produce.
    ''' </summary>
    Public Function rptBasicSettings(ByVal rptTitle As String, Optional ByVal oLandscape As Boolean = False) As C1PrintDocument
        Dim doc As New C1.C1Preview.C1PrintDocument()
        doc.Clear()
        doc.PageLayout.PageHeader = New RenderText(rptTitle)
        doc.PageLayout.PageHeader.Style.TextAlignHorz = AlignHorzEnum.Right
        doc.PageLayout.PageHeader.Style.Spacing.Bottom = "0.5cm"
        doc.PageLayout.PageHeader.Style.Borders.Bottom = LineDef.Default
        ' [PageNo] and [PageCount] are C1 tags that are filled in at render time. On the second
        ' page of a three-page report the footer reads Page 2 of 3.
        doc.PageLayout.PageFooter = New RenderText("Page [PageNo] of [PageCount]")
        doc.PageLayout.PageFooter.Style.TextAlignHorz = AlignHorzEnum.Right
        doc.PageLayout.PageFooter.Style.Spacing.Top = "0.5cm"
        doc.PageLayout.PageFooter.Style.Borders.Top = LineDef.Default
        ' The list reports pass True here for their wide tables. The single-part and transfer
        ' reports keep portrait.
        doc.PageLayout.PageSettings.Landscape = oLandscape


        Return doc
    End Function

    ''' <summary>
    ''' Writes text and styling into one cell of ctble and creates the cell on first access.
    ''' Alignment and border are chosen by plain string names. Most callers pass span 0 and set
    ''' SpanCols themselves on the following line, while MovementRow passes the span here.
    ''' </summary>
    Private Sub RndrCell(ByVal ctble As RenderTable, ByVal cRow As Integer, ByVal cCol As Integer, Optional ByVal cText As String = "", Optional ByVal cSize As Integer = 10, Optional ByVal cBold As Boolean = False, Optional ByVal cAlign As String = "Left", Optional ByVal cBorder As String = "None", Optional ByVal cSpan As Int16 = 0)
        Dim tcell As TableCell = ctble.Cells(cRow, cCol)
        ' Empty or whitespace-only text is replaced by a single space, so a missing value still
        ' produces a cell with text. For example, "   " becomes " ".
        If Trim(cText) <> "" Then
            tcell.Text = cText
        Else
            tcell.Text = " "
        End If
        tcell.Style.FontSize = cSize
        tcell.Style.FontBold = cBold

        ' A name outside the four listed cases leaves the cell's alignment as it was.
        Select Case cAlign
            Case "Left"
                tcell.Style.TextAlignHorz = AlignHorzEnum.Left
            Case "Right"
                tcell.Style.TextAlignHorz = AlignHorzEnum.Right
            Case "Center"
                tcell.Style.TextAlignHorz = AlignHorzEnum.Center
            Case "Justify"
                tcell.Style.TextAlignHorz = AlignHorzEnum.Justify
        End Select

        ' "None" and any other name not listed add no border. Each listed side gets a 1pt black
        ' line.
        Select Case cBorder
            Case "Top"
                tcell.Style.Borders.Top = New LineDef("1pt", Drawing.Color.Black)
            Case "Bottom"
                tcell.Style.Borders.Bottom = New LineDef("1pt", Drawing.Color.Black)
            Case "All"
                tcell.Style.Borders.All = New LineDef("1pt", Drawing.Color.Black)
            Case "Left"
                tcell.Style.Borders.Left = New LineDef("1pt", Drawing.Color.Black)
            Case "Right"
                tcell.Style.Borders.Right = New LineDef("1pt", Drawing.Color.Black)
        End Select

        ' A span of 0 or less leaves the cell's existing SpanCols untouched, so a span set earlier
        ' on the same cell survives the call.
        If cSpan > 0 Then
            tcell.SpanCols = cSpan
        End If
    End Sub

    ''' <summary>
    ''' Appends a separate RenderArea holding a one-row table to the document body. Callers call
    ''' this before they append their own content area, so the banner prints directly above that
    ''' section.
    ''' </summary>
    Private Sub SectionHeader(ByVal doc As C1PrintDocument, ByVal strHeader As String)
        Dim ra As New RenderArea
        Dim ret As New RenderTable
        ' Row 0 is set up as a page-header row group, so if the section's table breaks across
        ' pages the banner can repeat at the top of the new page.
        ret.Rows.Insert(0, 1)
        ret.RowGroups(0, 1).PageHeader = True
        ' The banner cell spans six columns and has a lavender background, which makes it wider
        ' than a single label cell.
        ret.Cells(0, 0).SpanCols = 6
        ret.Cells(0, 0).Text = strHeader
        ret.Cells(0, 0).Style.FontBold = True
        ret.Cells(0, 0).Style.TextAlignHorz = AlignHorzEnum.Center
        ret.Cells(0, 0).Style.BackColor = Drawing.Color.Lavender
        ra.Children.Add(ret)
        doc.Body.Children.Add(ra)
    End Sub

    ''' <summary>
    ''' Lays out one label/value line on an 11-column grid. The label sits in column 0 and spans
    ''' columns 0 to 2 at normal weight. The value sits in column 3 and spans columns 3 to 10 in
    ''' bold, both at 12pt. InfoRow uses the same layout, so sections from either helper line up.
    ''' </summary>
    Private Sub rndrInfoRow(ByVal ctble As RenderTable, ByVal cRow As Integer, ByVal rTitle As String, ByVal rValue As String)
        ctble.Cells(cRow, 0).Text = rTitle
        ctble.Cells(cRow, 0).SpanCols = 3
        ctble.Cells(cRow, 0).Style.FontSize = 12
        ctble.Cells(cRow, 0).Style.FontBold = False
        ctble.Cells(cRow, 3).Text = rValue
        ctble.Cells(cRow, 3).SpanCols = 8
        ctble.Cells(cRow, 3).Style.FontSize = 12
        ctble.Cells(cRow, 3).Style.FontBold = True
    End Sub

    ''' <summary>
    ''' Loads the settings row whose ModuleNo is '3000' into UserFields. If no such row exists,
    ''' CreateSettings is called and the query runs again.
    ''' </summary>
    Private Sub GetUserFields()
        Dim rdr As SqlDataReader
        Dim sqlSettings As String = "SELECT * FROM ModSettings WHERE ModuleNo = '3000'"
        rdr = PartsData.MainDataReader(sqlSettings)
        ' The first reader has to be closed before CreateSettings runs and before a second reader
        ' replaces the variable.
        If Not rdr.HasRows Then
            rdr.Close()
            CreateSettings()
            rdr = PartsData.MainDataReader(sqlSettings)
        End If

        ' This check runs again because the settings row can still be missing after creation. In
        ' that case UserFields keeps its previous contents.
        If rdr.HasRows Then
            rdr.Read()
            UserFields(0) = rdr("UserGroup")
            UserFields(1) = rdr("User1")
            UserFields(2) = rdr("User2")
            UserFields(3) = rdr("User3")
            UserFields(4) = rdr("User4")
            UserFields(5) = rdr("User5")
            UserFields(6) = rdr("User6")
            UserFields(7) = rdr("User7")
            UserFields(8) = rdr("User8")
        End If

        rdr.Close()
    End Sub

    ''' <summary>
    ''' Prints a full sheet for one part. It reads the part's Inventory row and titles the document
    ''' with the part's Description. It then adds the General, Inventory and special-field sections
    ''' in that order, and finally previews, prints or quick-prints the result.
    ''' </summary>
    Public Sub PrintInventoryItem(ByVal PartGuid As Guid, Optional showPreview As Boolean = True, Optional qwkPrint As Boolean = False)
        Dim sqlInfo As String = "SELECT * FROM Inventory WHERE UniqueID = '" & PartGuid.ToString & "'"

        Dim sqlConnection1 = New SqlConnection(MainConnect())
        Dim reader As SqlDataReader

        Try
            ' If the connection fails, the error is shown and the method returns before any
            ' document exists.
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            Dim command As SqlCommand = New SqlCommand(sqlInfo, sqlConnection1)
            reader = command.ExecuteReader()
        Catch ex As Exception
            ' The SQL text is appended to the error message, so a failed query can be seen in
            ' full.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & sqlInfo, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Sub
        End Try

        ' Positions the reader on the first matching row. PartGeneralInfo and PartInventory both
        ' read from this same current row, so the reader must stay on it until both have run.
        reader.Read()
        Dim partDescription As String = reader("Description")
        Dim doc As C1PrintDocument = rptBasicSettings(partDescription)
        PartGeneralInfo(doc, reader)
        PartInventory(doc, reader)
        ' The special fields come from a separate reader opened through PartsData, so they do not
        ' disturb this reader.
        PrintSpecialFields(doc, PartGuid.ToString())

        Dim ppre As New SSTPreview.sstPreview

        ' The reader is closed only after every section that reads from it has been built.
        reader.Close()
        sqlConnection1.Close()

        ' showPreview takes priority over the other flag. qwkPrint matters only when showPreview
        ' is False: True selects quick print and False selects normal print. For example,
        ' showPreview False with qwkPrint True gives psQuickPrint.
        If showPreview Then
            ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")
        Else
            If qwkPrint Then
                ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psQuickPrint, "")
            Else
                ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPrint, "")
            End If
        End If

        ppre = Nothing

    End Sub

    'Adds the GENERAL information of the part from the Inventory table to the document
    Private Sub PartGeneralInfo(ByVal doc As C1PrintDocument, ByVal rdr As SqlDataReader)

        'Create the rendering area and table
        Dim ra As New RenderArea()
        Dim rt As New RenderTable()
        ' The paragraph stays empty. It is placed ahead of the table inside the same area.
        Dim rp As RenderParagraph = New RenderParagraph()

        ' SectionHeader appends its banner area now, before this method appends its own area at
        ' the end, so the banner prints above the rows.
        SectionHeader(doc, "General Information")

        ' Rows 1 and 11 are blank spacer lines around the data, and row 0 is never written.
        ' Because rndrInfoRow spans columns 3 to 10, the table is 11 columns wide.
        rndrInfoRow(rt, 1, " ", " ")
        rndrInfoRow(rt, 2, "Description:", rdr("Description"))
        ' Each nullable column follows the same pattern: a DBNull value becomes a single space, so
        ' the label still prints with an empty value beside it.
        If Not IsDBNull(rdr("Reference")) Then
            rndrInfoRow(rt, 3, "Reference:", rdr("Reference"))
        Else
            rndrInfoRow(rt, 3, "Reference:", " ")
        End If
        If Not IsDBNull(rdr("PartNo")) Then
            rndrInfoRow(rt, 4, "Part No:", rdr("PartNo"))
        Else
            rndrInfoRow(rt, 4, "Part No:", " ")
        End If
        If Not IsDBNull(rdr("Manufacturer")) Then
            rndrInfoRow(rt, 5, "Manufacturer:", rdr("Manufacturer"))
        Else
            rndrInfoRow(rt, 5, "Manufacturer:", " ")
        End If
        If Not IsDBNull(rdr("Vendor")) Then
            rndrInfoRow(rt, 6, "Primary Vendor:", rdr("Vendor"))
        Else
            rndrInfoRow(rt, 6, "Primary Vendor:", " ")
        End If
        If Not IsDBNull(rdr("Location")) Then
            rndrInfoRow(rt, 7, "Location:", rdr("Location"))
        Else
            rndrInfoRow(rt, 7, "Location:", " ")
        End If
        If Not IsDBNull(rdr("StorageLocation")) Then
            rndrInfoRow(rt, 8, "Storage Location:", rdr("StorageLocation"))
        Else
            rndrInfoRow(rt, 8, "Storage Location:", " ")
        End If

        If Not IsDBNull(rdr("UnitPrice")) Then
            ' FormatCurrency uses the current culture's currency format. Under en-US, 4.5 prints
            ' as $4.50.
            rndrInfoRow(rt, 9, "Unit Price:", FormatCurrency(rdr("UnitPrice")))
        Else
            rndrInfoRow(rt, 9, "UnitPrice:", " ")
        End If

        If Not IsDBNull(rdr("Specs")) Then
            rndrInfoRow(rt, 10, "Specifications:", rdr("Specs"))
        Else
            rndrInfoRow(rt, 10, "Specifications:", " ")
        End If

        rndrInfoRow(rt, 11, " ", " ")

        'Add the paragraph and table to the RenderArea - then add the 
        'RenderArea to the document
        ra.Children.Add(rp)
        ra.Children.Add(rt)
        doc.Body.Children.Add(ra)


    End Sub

    'Adds the INVENTORY CONTROL information of the part from the Inventory table to the document
    Private Sub PartInventory(ByVal doc As C1PrintDocument, ByVal rdr As SqlDataReader)

        'Create the rendering area and table
        Dim ra As New RenderArea()
        Dim rt As New RenderTable()
        Dim rp As RenderParagraph = New RenderParagraph()

        SectionHeader(doc, "Inventory Information")

        ' Same spacer pattern as the General section: row 1 is blank here, and row 8 is blank at
        ' the end.
        rndrInfoRow(rt, 1, " ", " ")

        ' Quantities are shown with two decimals, so 12 prints as 12.00. A null quantity prints as
        ' a literal "0" instead of a blank.
        If Not IsDBNull(rdr("InStockQty")) Then
            rndrInfoRow(rt, 2, "Quantity In Stock", FormatNumber(rdr("InStockQty"), 2))
        Else
            rndrInfoRow(rt, 2, "Quantity In Stock", "0")
        End If
        If Not IsDBNull(rdr("MinLevel")) Then
            rndrInfoRow(rt, 3, "Mimimun Level:", FormatNumber(rdr("MinLevel"), 2))
        Else
            rndrInfoRow(rt, 3, "Mimimun Level:", "0")
        End If

        If Not IsDBNull(rdr("MaxLevel")) Then
            rndrInfoRow(rt, 4, "Maximun Level:", FormatNumber(rdr("MaxLevel"), 2))
        Else
            rndrInfoRow(rt, 4, "Maximun Level:", "0")
        End If

        If Not IsDBNull(rdr("ReorderQty")) Then
            rndrInfoRow(rt, 5, "Reorder Quantity:", FormatNumber(rdr("ReorderQty"), 2))
        Else
            rndrInfoRow(rt, 5, "Reorder Quantity:", "0")
        End If

        If Not IsDBNull(rdr("UnitType")) Then
            rndrInfoRow(rt, 6, "Unit Type:", rdr("UnitType"))
        Else
            rndrInfoRow(rt, 6, "Unit Type:", " ")
        End If

        ' Unlike the quantities above, a null ItemUnit prints as a blank value rather than "0".
        If Not IsDBNull(rdr("ItemUnit")) Then
            rndrInfoRow(rt, 7, "Items Per Unit:", FormatNumber(rdr("ItemUnit"), 2))
        Else
            rndrInfoRow(rt, 7, "Items Per Unit:", " ")
        End If

        rndrInfoRow(rt, 8, " ", " ")

        'Add the paragraph and table to the RenderArea - then add the 
        'RenderArea to the document
        ra.Children.Add(rp)
        ra.Children.Add(rt)
        doc.Body.Children.Add(ra)

    End Sub

    ''' <summary>
    ''' Builds a section of eight user-defined values. The banner text comes from GrpTitle, the
    ''' labels from Title1 to Title8, and the values from User1 to User8, all in the row rdr
    ''' currently points at.
    ''' </summary>
    Private Sub PartUserFields(ByVal doc As C1PrintDocument, ByVal rdr As SqlDataReader)

        'Create the rendering area and table
        Dim ra As New RenderArea()
        Dim rt As New RenderTable()
        Dim rp As RenderParagraph = New RenderParagraph()

        ' Refreshes the module-level UserFields array before the section is built. The rows below
        ' take their labels from rdr, not from that array.
        GetUserFields()

        ' A part without a group title adds nothing at all: the method returns before the banner
        ' is written or the area is attached.
        If IsDBNull(rdr("GrpTitle")) Then Exit Sub

        SectionHeader(doc, rdr("GrpTitle"))

        rndrInfoRow(rt, 1, " ", " ")

        If Not IsDBNull(rdr("User1")) Then
            ' The TitleN columns are used as labels without a DBNull check. Only the UserN values
            ' fall back to a blank.
            rndrInfoRow(rt, 2, rdr("Title1"), rdr("User1"))
        Else
            rndrInfoRow(rt, 2, rdr("Title1"), " ")
        End If
        If Not IsDBNull(rdr("User2")) Then
            rndrInfoRow(rt, 3, rdr("Title2"), rdr("User2"))
        Else
            rndrInfoRow(rt, 3, rdr("Title2"), " ")

        End If
        If Not IsDBNull(rdr("User3")) Then
            rndrInfoRow(rt, 4, rdr("Title3"), rdr("User3"))
        Else
            rndrInfoRow(rt, 4, rdr("Title3"), " ")

        End If
        If Not IsDBNull(rdr("User4")) Then
            rndrInfoRow(rt, 5, rdr("Title4"), rdr("User4"))
        Else
            rndrInfoRow(rt, 5, rdr("Title4"), " ")

        End If
        If Not IsDBNull(rdr("User5")) Then
            rndrInfoRow(rt, 6, rdr("Title5"), rdr("User5"))
        Else
            rndrInfoRow(rt, 6, rdr("Title5"), " ")

        End If
        If Not IsDBNull(rdr("User6")) Then
            rndrInfoRow(rt, 7, rdr("Title6"), rdr("User6"))
        Else
            rndrInfoRow(rt, 7, rdr("Title6"), " ")

        End If
        If Not IsDBNull(rdr("User7")) Then
            rndrInfoRow(rt, 8, rdr("Title7"), rdr("User7"))
        Else
            rndrInfoRow(rt, 8, rdr("Title7"), " ")

        End If
        If Not IsDBNull(rdr("User8")) Then
            rndrInfoRow(rt, 9, rdr("Title8"), rdr("User8"))
        Else
            rndrInfoRow(rt, 9, rdr("Title8"), " ")

        End If

        rndrInfoRow(rt, 10, " ", " ")

        'Add the paragraph and table to the RenderArea - then add the 
        'RenderArea to the document
        ra.Children.Add(rp)
        ra.Children.Add(rt)
        doc.Body.Children.Add(ra)

    End Sub

    ''' <summary>
    ''' Fills one row of the 17-column Inventory Report table. When IsHeader is True it writes only
    ''' the caption row 0. Otherwise it queries Inventory for PartGuid and writes the part into row
    ''' tRow. Doc is not used inside.
    ''' </summary>
    Private Function ShowPartRow(ByVal PartGuid As Guid, ByVal Doc As C1PrintDocument, _
                                         ByVal tbl As RenderTable, ByVal tRow As Integer, _
                                         Optional ByVal IsHeader As Boolean = False) As Double

        Dim totalPrice As Double = 0
        Dim rowPartQty As Double
        Dim rowPrice As Double
        Dim rowTotalPrice As Double = 0.00
        Dim partRow As SqlDataReader
        Dim sqlInfo As String

        If IsHeader Then
            tbl.Rows.Insert(0, 0)
            ' Marks row 0 as a page header, so the captions repeat at the top of each page the
            ' table spans.
            tbl.RowGroups(0, 1).PageHeader = True

            ' Column plan, which must match the data row below: Reference 0-1, Description 2-5,
            ' Part No 6-7, On Hand 8, Max 9, Min 10, Order Qty 11, Unit Cost 12, Extended Cost
            ' 13-14, Storage 15-16. That makes 17 columns, indexes 0 to 16.
            RndrCell(tbl, 0, 0, "Reference", 8, True, "Center", "All")
            tbl.Cells(0, 0).SpanCols = 2
            RndrCell(tbl, 0, 2, "Description", 8, True, "Center", "All")
            tbl.Cells(0, 2).SpanCols = 4
            RndrCell(tbl, 0, 6, "Part No", 8, True, "Center", "All")
            tbl.Cells(0, 6).SpanCols = 2
            RndrCell(tbl, 0, 8, "On Hand", 8, True, "Center", "All")
            RndrCell(tbl, 0, 9, "Max Level", 8, True, "Center", "All")
            RndrCell(tbl, 0, 10, "Min Level", 8, True, "Center", "All")
            RndrCell(tbl, 0, 11, "Order Qty", 8, True, "Center", "All")
            RndrCell(tbl, 0, 12, "Unit Cost", 8, True, "Center", "All")
            RndrCell(tbl, 0, 13, "Extended Cost", 8, True, "Center", "All")
            tbl.Cells(0, 13).SpanCols = 2
            RndrCell(tbl, 0, 15, "Storage", 8, True, "Center", "All")
            tbl.Cells(0, 15).SpanCols = 2

            Exit Function
        End If

        rowPartQty = 0
        rowPrice = 0.0
        rowTotalPrice = 0.0
        totalPrice = 0.0

        ' An empty Guid leaves row tRow unwritten and skips the query entirely.
        If PartGuid = Guid.Empty Then Exit Function

        sqlInfo = "SELECT * FROM Inventory WHERE UniqueID = '" & PartGuid.ToString & "'"
        ' A new connection is opened for every row, because the caller's connection is still busy
        ' with its open reader.
        Dim sqlConnection1 = New SqlConnection(MainConnect())

        Try
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Function
        End Try

        Try
            Dim command As SqlCommand = New SqlCommand(sqlInfo, sqlConnection1)
            partRow = command.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & sqlInfo, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Function
        End Try


        ' If no Inventory row matches the Guid, nothing is written to row tRow, although the
        ' caller has already counted it.
        If partRow.HasRows Then

            partRow.Read()

            If Not IsDBNull(partRow("Reference")) Then
                RndrCell(tbl, tRow, 0, partRow("Reference"), 8, False, "Center", "None")
            Else
                RndrCell(tbl, tRow, 0, " ", 8, False, "Center", "None")
            End If
            tbl.Cells(tRow, 0).SpanCols = 2


            ' Description and Manufacturer share one cell, with Manufacturer on a second line. If
            ' only Manufacturer is present, the cell starts with a line break.
            Dim strDesc As String = ""

            If Not IsDBNull(partRow("Description")) Then
                strDesc = partRow("Description")
            End If
            If Not IsDBNull(partRow("Manufacturer")) Then
                strDesc += vbCrLf & partRow("Manufacturer")
            End If
            RndrCell(tbl, tRow, 2, strDesc, 8, False, "Left", "None")
            tbl.Cells(tRow, 2).SpanCols = 4

            If Not IsDBNull(partRow("PartNo")) Then
                RndrCell(tbl, tRow, 6, partRow("PartNo"), 8, False, "Left", "None")
            Else
                RndrCell(tbl, tRow, 6, " ", 8, False, "Left", "None")
            End If
            tbl.Cells(tRow, 6).SpanCols = 2

            rowPartQty = 0
            ' On Hand is displayed with one decimal.
            If Not IsDBNull(partRow("InStockQty")) Then
                RndrCell(tbl, tRow, 8, FormatNumber(partRow("InStockQty"), 1), 8, False, "Right", "None")
                ' The extended cost uses the On Hand quantity, fractions included. For example,
                ' 2.5 on hand at 4.00 gives an extended cost of 10.00.
                rowPartQty = partRow("InStockQty")
            Else
                RndrCell(tbl, tRow, 8, "0", 8, False, "Right", "None")
            End If

            If Not IsDBNull(partRow("MaxLevel")) Then
                RndrCell(tbl, tRow, 9, FormatNumber(partRow("MaxLevel"), 1), 8, False, "Right", "None")
            Else
                RndrCell(tbl, tRow, 9, "0", 8, False, "Right", "None")
            End If

            If Not IsDBNull(partRow("MinLevel")) Then
                RndrCell(tbl, tRow, 10, FormatNumber(partRow("MinLevel"), 1), 8, False, "Right", "None")
            Else
                RndrCell(tbl, tRow, 10, "0", 8, False, "Right", "None")
            End If

            If Not IsDBNull(partRow("ReorderQty")) Then
                RndrCell(tbl, tRow, 11, FormatNumber(partRow("ReorderQty"), 1), 8, False, "Right", "None")
            Else
                RndrCell(tbl, tRow, 11, "0", 8, False, "Right", "None")
            End If

            rowPrice = 0.0
            If Not IsDBNull(partRow("UnitPrice")) Then
                RndrCell(tbl, tRow, 12, FormatNumber(partRow("UnitPrice"), 2), 8, False, "Right", "None")
                rowPrice = partRow("UnitPrice")
            Else
                RndrCell(tbl, tRow, 12, "0", 8, False, "Right", "None")
            End If

            rowTotalPrice = 0
            ' Both values must be positive before they are multiplied. For example, -3 on hand at
            ' 5.00, or any quantity with a null price, leaves the extended cost at 0.
            If rowPartQty > 0 And rowPrice > 0.0 Then
                rowTotalPrice = rowPartQty * rowPrice
            End If

            totalPrice += rowTotalPrice

            ' A zero result prints as a bare "0" rather than 0.00.
            If rowTotalPrice > 0.0 Then
                RndrCell(tbl, tRow, 13, FormatNumber(rowTotalPrice, 2), 8, False, "Right", "None")
                rowPrice = partRow("UnitPrice")
            Else
                RndrCell(tbl, tRow, 13, "0", 8, False, "Right", "None")
            End If
            tbl.Cells(tRow, 13).SpanCols = 2


            If Not IsDBNull(partRow("StorageLocation")) Then
                RndrCell(tbl, tRow, 15, partRow("StorageLocation"), 8, False, "Left", "None")
            Else
                RndrCell(tbl, tRow, 15, " ", 8, False, "Left", "None")
            End If
            tbl.Cells(tRow, 15).SpanCols = 2

        End If

        ' The per-row reader and connection are closed here. Every path that reaches this line
        ' opened them successfully.
        partRow.Close()
        sqlConnection1.Close()

    End Function

    ''' <summary>
    ''' Builds the landscape Inventory Report. rptSQL must return a UniqueID column that holds a
    ''' Guid, and each returned row becomes one table row through ShowPartRow.
    ''' </summary>
    Public Sub InventoryReport(ByVal rptSQL As String, Optional ByVal rptTitle As String = "Inventory Report")
        ' Blank or whitespace-only SQL exits before anything is opened or shown.
        If Trim(rptSQL) = "" Then Exit Sub
        Dim reader As SqlDataReader

        Dim sqlConnection1 = New SqlConnection(MainConnect())

        Try
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        Try
            Dim command As SqlCommand = New SqlCommand(rptSQL, sqlConnection1)
            reader = command.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & rptSQL, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Sub
        End Try

        Dim ra As New RenderArea
        Dim PartCount As Integer = 0
        Dim rt As New RenderTable()
        ' The document is created before the rows are read, so it exists even when the query
        ' returns nothing.
        Dim doc As C1PrintDocument = rptBasicSettings(rptTitle, True)

        If reader.HasRows Then
            Do While reader.Read()
                ' On the first record the header call writes row 0, and then PartCount moves to 1
                ' for the first data row. With three records, the table gets the header in row 0
                ' and data in rows 1, 2 and 3.
                If PartCount = 0 Then
                    ShowPartRow(reader("UniqueID"), doc, rt, 0, True)
                End If
                PartCount += 1
                ShowPartRow(reader("UniqueID"), doc, rt, PartCount)
            Loop

            ' Grid lines are applied to the whole table once, after all rows exist.
            rt.Style.GridLines.All = LineDef.Default

            ' Colors header cells 0 to 16, which covers all 17 columns of the ShowPartRow layout,
            ' including the cells inside spans.
            For ctr As Int16 = 0 To 16
                rt.Cells(0, ctr).Style.BackColor = Drawing.Color.Bisque
            Next

            ra.Children.Add(rt)
            doc.Body.Children.Add(ra)

        End If

        reader.Close()
        sqlConnection1.Close()

        ' The preview opens even when the query returned no rows. In that case the document shows
        ' only its page header and footer.
        Dim ppre As New SSTPreview.sstPreview
        ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")

    End Sub


    ''' <summary>
    ''' Builds the landscape Wizard Report from rptSQL using the 18-column ShowWizRow layout. rptSQL
    ''' must return a UniqueID Guid column. A failed query or an empty result returns silently,
    ''' without a message or a document.
    ''' </summary>
    Public Sub WizardReport(ByVal rptSQL As String, Optional ByVal rptTitle As String = "Wizard Report")
        Dim reader As SqlDataReader

        Try
            ' The reader comes from PartsData, so no connection is opened or closed in this
            ' method. Only the reader is closed at the end.
            reader = PartsData.rptMainDataReader(rptSQL, False)
            If Not reader.HasRows Then
                reader.Close()
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        Dim ra As New RenderArea
        Dim PartCount As Integer = 0
        Dim rt As New RenderTable()
        Dim doc As C1PrintDocument = rptBasicSettings(rptTitle, True)

        ' At this point the reader is already known to have rows, because the empty case returned
        ' above.
        If reader.HasRows Then
            Do While reader.Read()
                If PartCount = 0 Then
                    ShowWizRow(reader("UniqueID"), doc, rt, 0, True)
                End If
                PartCount += 1
                ShowWizRow(reader("UniqueID"), doc, rt, PartCount)
            Loop

            rt.Style.GridLines.All = LineDef.Default

            ' Colors header cells 0 to 17, which matches the 18 columns of the ShowWizRow layout.
            For ctr As Int16 = 0 To 17
                rt.Cells(0, ctr).Style.BackColor = Drawing.Color.Bisque
            Next

            ra.Children.Add(rt)
            doc.Body.Children.Add(ra)

        End If

        reader.Close()

        Dim ppre As New SSTPreview.sstPreview
        ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")

    End Sub


    ''' <summary>
    ''' Fills one row of the 18-column Wizard and Groups table. IsHeader writes the caption row 0.
    ''' Otherwise it queries Inventory for PartGuid on a new connection and writes row tRow. Unlike
    ''' ShowPartRow, it shows Vendor and an On Order flag instead of an extended cost.
    ''' </summary>
    Private Function ShowWizRow(ByVal PartGuid As Guid, ByVal Doc As C1PrintDocument, _
                                     ByVal tbl As RenderTable, ByVal tRow As Integer, _
                                     Optional ByVal IsHeader As Boolean = False) As Double

        Dim totalPrice As Double = 0
        Dim rowPartQty As Integer
        Dim rowPrice As Double
        Dim rowTotalPrice As Double = 0.00
        Dim partRow As SqlDataReader
        Dim sqlInfo As String

        If IsHeader Then
            tbl.Rows.Insert(0, 0)
            tbl.RowGroups(0, 1).PageHeader = True

            ' Column plan: Reference 0-1, Description 2-5, Part No 6-7, Vendor 8-9, On Hand 10,
            ' Max 11, Min 12, Order Qty 13, Unit Cost 14, Storage 15-16, On Order 17. That makes
            ' 18 columns, indexes 0 to 17.
            RndrCell(tbl, 0, 0, "Reference", 8, True, "Center", "All")
            tbl.Cells(0, 0).SpanCols = 2
            RndrCell(tbl, 0, 2, "Description", 8, True, "Center", "All")
            tbl.Cells(0, 2).SpanCols = 4
            RndrCell(tbl, 0, 6, "Part No", 8, True, "Center", "All")
            tbl.Cells(0, 6).SpanCols = 2
            RndrCell(tbl, 0, 8, "Vendor", 8, True, "Center", "All")
            tbl.Cells(0, 8).SpanCols = 2
            RndrCell(tbl, 0, 10, "On Hand", 8, True, "Center", "All")
            RndrCell(tbl, 0, 11, "Max Level", 8, True, "Center", "All")
            RndrCell(tbl, 0, 12, "Min Level", 8, True, "Center", "All")
            RndrCell(tbl, 0, 13, "Order Qty", 8, True, "Center", "All")
            RndrCell(tbl, 0, 14, "Unit Cost", 8, True, "Center", "All")
            RndrCell(tbl, 0, 15, "Storage", 8, True, "Center", "All")
            tbl.Cells(0, 15).SpanCols = 2
            RndrCell(tbl, 0, 17, "On Order", 8, True, "Center", "All")

            Exit Function
        End If

        rowPartQty = 0
        rowPrice = 0.0
        rowTotalPrice = 0.0
        totalPrice = 0.0

        ' An empty Guid leaves row tRow unwritten and skips the query.
        If PartGuid = Guid.Empty Then Exit Function

        sqlInfo = "SELECT * FROM Inventory WHERE UniqueID = '" & PartGuid.ToString & "'"
        Dim sqlConnection1 = New SqlConnection(MainConnect())

        Try
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Function
        End Try

        Try
            Dim command As SqlCommand = New SqlCommand(sqlInfo, sqlConnection1)
            partRow = command.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & sqlInfo, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Function
        End Try


        ' If no Inventory row matches, row tRow stays empty.
        If partRow.HasRows Then

            partRow.Read()

            If Not IsDBNull(partRow("Reference")) Then
                RndrCell(tbl, tRow, 0, partRow("Reference"), 8, False, "Center", "None")
            Else
                RndrCell(tbl, tRow, 0, " ", 8, False, "Center", "None")
            End If
            tbl.Cells(tRow, 0).SpanCols = 2


            Dim strDesc As String = ""

            If Not IsDBNull(partRow("Description")) Then
                strDesc = partRow("Description")
            End If
            If Not IsDBNull(partRow("Manufacturer")) Then
                strDesc += vbCrLf & partRow("Manufacturer")
            End If
            RndrCell(tbl, tRow, 2, strDesc, 8, False, "Left", "None")
            tbl.Cells(tRow, 2).SpanCols = 4

            If Not IsDBNull(partRow("PartNo")) Then
                RndrCell(tbl, tRow, 6, partRow("PartNo"), 8, False, "Left", "None")
            Else
                RndrCell(tbl, tRow, 6, " ", 8, False, "Left", "None")
            End If
            tbl.Cells(tRow, 6).SpanCols = 2

            If Not IsDBNull(partRow("Vendor")) Then
                RndrCell(tbl, tRow, 8, partRow("Vendor"), 8, False, "Left", "None")
            Else
                RndrCell(tbl, tRow, 8, " ", 8, False, "Left", "None")
            End If
            tbl.Cells(tRow, 8).SpanCols = 2

            rowPartQty = 0
            If Not IsDBNull(partRow("InStockQty")) Then
                RndrCell(tbl, tRow, 10, FormatNumber(partRow("InStockQty"), 1), 8, False, "Right", "None")
                rowPartQty = partRow("InStockQty")
            Else
                RndrCell(tbl, tRow, 10, "0", 8, False, "Right", "None")
            End If

            If Not IsDBNull(partRow("MaxLevel")) Then
                RndrCell(tbl, tRow, 11, FormatNumber(partRow("MaxLevel"), 1), 8, False, "Right", "None")
            Else
                RndrCell(tbl, tRow, 11, "0", 8, False, "Right", "None")
            End If

            If Not IsDBNull(partRow("MinLevel")) Then
                RndrCell(tbl, tRow, 12, FormatNumber(partRow("MinLevel"), 1), 8, False, "Right", "None")
            Else
                RndrCell(tbl, tRow, 12, "0", 8, False, "Right", "None")
            End If

            If Not IsDBNull(partRow("ReorderQty")) Then
                RndrCell(tbl, tRow, 13, FormatNumber(partRow("ReorderQty"), 1), 8, False, "Right", "None")
            Else
                RndrCell(tbl, tRow, 13, "0", 8, False, "Right", "None")
            End If

            rowPrice = 0.0
            If Not IsDBNull(partRow("UnitPrice")) Then
                RndrCell(tbl, tRow, 14, FormatNumber(partRow("UnitPrice"), 2), 8, False, "Right", "None")
                rowPrice = partRow("UnitPrice")
            Else
                RndrCell(tbl, tRow, 14, "0", 8, False, "Right", "None")
            End If

            rowTotalPrice = 0
            ' The product is calculated here, but no column in this layout displays it.
            If rowPartQty > 0 And rowPrice > 0.0 Then
                rowTotalPrice = rowPartQty * rowPrice
            End If

            totalPrice += rowTotalPrice

            If Not IsDBNull(partRow("StorageLocation")) Then
                RndrCell(tbl, tRow, 15, partRow("StorageLocation"), 8, False, "Left", "None")
            Else
                RndrCell(tbl, tRow, 15, " ", 8, False, "Left", "None")
            End If
            tbl.Cells(tRow, 15).SpanCols = 2

            ' The On Order column shows "Yes" when the flag is True and a blank for any other
            ' value.
            If partRow("OnOrder") = True Then
                RndrCell(tbl, tRow, 17, "Yes", 8, False, "Left", "None")
            Else
                RndrCell(tbl, tRow, 17, " ", 8, False, "Left", "None")
            End If

        End If

        partRow.Close()
        sqlConnection1.Close()

    End Function

    ''' <summary>
    ''' Builds the landscape movement report directly from the rows of rptSQL, one table row per
    ''' record. The query must return Date, Description, ActivityType, Qty, UserName, Account and
    ''' Reference columns, because MovementRow reads them by name.
    ''' </summary>
    Public Sub MovementReport(ByVal rptSQL As String, Optional ByVal rptTitle As String = "Parts Movement Report")

        Dim sqlConnection1 = New SqlConnection(MainConnect())
        'Open the connection
        Try
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        'Open the Data Reader
        Dim reader As SqlDataReader

        Try
            Dim command As SqlCommand = New SqlCommand(rptSQL, sqlConnection1)
            reader = command.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & rptSQL, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Sub
        End Try

        Dim ra As New RenderArea
        Dim PartCount As Integer = 0
        Dim rt As New RenderTable()
        Dim doc As C1PrintDocument = rptBasicSettings(rptTitle, True)

        If reader.HasRows Then
            ' MovementRow receives the live reader and reads whichever record is current. It does
            ' not look up Inventory again, so this loop is the only query.
            Do While reader.Read()
                If PartCount = 0 Then
                    MovementRow(reader, doc, rt, 0, True)
                End If
                PartCount += 1
                MovementRow(reader, doc, rt, PartCount)
            Loop

            rt.Style.GridLines.All = LineDef.Default

            ' Colors header cells 0 to 12, which matches the 13 columns MovementRow lays out.
            For ctr As Int16 = 0 To 12 'column count
                rt.Cells(0, ctr).Style.BackColor = Drawing.Color.Bisque
            Next

            ra.Children.Add(rt)
            doc.Body.Children.Add(ra)

        End If

        reader.Close()
        sqlConnection1.Close()

        Dim ppre As New SSTPreview.sstPreview
        ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")

    End Sub

    ''' <summary>
    ''' Writes the caption row when IsHeader is True. Otherwise it writes the reader's current
    ''' record into row tRow. Doc is not used inside.
    ''' </summary>
    Private Sub MovementRow(ByVal rdr As SqlDataReader, ByVal Doc As C1PrintDocument, ByVal tbl As RenderTable, ByVal tRow As Integer, Optional ByVal IsHeader As Boolean = False)
        If IsHeader Then
            tbl.Rows.Insert(0, 0)
            tbl.RowGroups(0, 1).PageHeader = True

            ' The headers use the span argument of RndrCell: Date 0, Description 1-3, Activity
            ' 4-5, Quantity 6, Checked Out By 7-8, Account 9-10, Reference 11-12.
            RndrCell(tbl, 0, 0, "Date", 8, True, "Center", "All")
            RndrCell(tbl, 0, 1, "Description", 8, True, "Center", "All", 3)
            RndrCell(tbl, 0, 4, "Activity", 8, True, "Center", "All", 2)
            RndrCell(tbl, 0, 6, "Quantity", 8, True, "Center", "All")
            RndrCell(tbl, 0, 7, "Checked Out By", 8, True, "Center", "All", 2)
            RndrCell(tbl, 0, 9, "Account", 8, True, "Center", "All", 2)
            RndrCell(tbl, 0, 11, "Reference", 8, True, "Center", "All", 2)
            Exit Sub
        End If

        If Not IsDBNull(rdr("Date")) Then
            ' The date uses the short date format of the current culture. A null date becomes a
            ' blank, left-aligned cell.
            RndrCell(tbl, tRow, 0, FormatDateTime(rdr("Date"), DateFormat.ShortDate), 8, False, "Center", "None")
        Else
            RndrCell(tbl, tRow, 0, " ", 8, False, "Left", "None")
        End If

        Dim tDesc As String = ""
        If Not IsDBNull(rdr("Description")) Then
            tDesc = rdr("Description")
        End If
        ' The data cells from here on get borders on all sides, while the date cell gets none.
        RndrCell(tbl, tRow, 1, tDesc, 8, False, "Left", "All", 3)

        tDesc = ""
        If Not IsDBNull(rdr("ActivityType")) Then
            tDesc = rdr("ActivityType")
        End If
        RndrCell(tbl, tRow, 4, tDesc, 8, False, "Left", "All", 2)

        tDesc = "0"
        If Not IsDBNull(rdr("Qty")) Then
            ' FormatNumber with no digit count uses the culture's default number of decimals. A
            ' null Qty prints as "0".
            tDesc = FormatNumber(rdr("Qty"))
        End If
        RndrCell(tbl, tRow, 6, tDesc, 8, False, "Right", "All")

        tDesc = ""
        If Not IsDBNull(rdr("UserName")) Then
            tDesc = rdr("UserName")
        End If
        RndrCell(tbl, tRow, 7, tDesc, 8, False, "Left", "All", 2)

        tDesc = ""
        If Not IsDBNull(rdr("Account")) Then
            tDesc = rdr("Account")
        End If
        RndrCell(tbl, tRow, 9, tDesc, 8, False, "Left", "All", 2)

        tDesc = ""
        If Not IsDBNull(rdr("Reference")) Then
            tDesc = rdr("Reference")
        End If
        RndrCell(tbl, tRow, 11, tDesc, 8, False, "Left", "All", 2)

    End Sub

    ''' <summary>
    ''' Writes the 20-column checkout layout. IsHeader writes captions in row 0. Otherwise the
    ''' current record goes into row tRow, with a Total column that this method computes from Qty
    ''' and UnitPrice.
    ''' </summary>
    Private Sub CheckoutRow(ByVal rdr As SqlDataReader, ByVal Doc As C1PrintDocument, ByVal tbl As RenderTable, ByVal tRow As Integer, Optional ByVal IsHeader As Boolean = False)
        If IsHeader Then
            tbl.Rows.Insert(0, 0)
            tbl.RowGroups(0, 1).PageHeader = True

            ' Column plan: Date 0-1, Qty 2, Reference 3-4, Description 5-7, Part No 8-9, Account
            ' 10-11, Activity 12-13, User Name 14-15, Unit Cost 16-17, Total 18-19. That makes 20
            ' columns, indexes 0 to 19.
            RndrCell(tbl, 0, 0, "Date", 8, True, "Center", "All")
            tbl.Cells(0, 0).SpanCols = 2
            RndrCell(tbl, 0, 2, "Qty", 8, True, "Center", "All")
            RndrCell(tbl, 0, 3, "Reference", 8, True, "Center", "All")
            tbl.Cells(0, 3).SpanCols = 2
            RndrCell(tbl, 0, 5, "Description", 8, True, "Center", "All")
            tbl.Cells(0, 5).SpanCols = 3
            RndrCell(tbl, 0, 8, "Part No", 8, True, "Center", "All")
            tbl.Cells(0, 8).SpanCols = 2
            RndrCell(tbl, 0, 10, "Account", 8, True, "Center", "All")
            tbl.Cells(0, 10).SpanCols = 2
            RndrCell(tbl, 0, 12, "Activity", 8, True, "Center", "All")
            tbl.Cells(0, 12).SpanCols = 2
            RndrCell(tbl, 0, 14, "User Name", 8, True, "Center", "All")
            tbl.Cells(0, 14).SpanCols = 2
            RndrCell(tbl, 0, 16, "Unit Cost", 8, True, "Center", "All")
            tbl.Cells(0, 16).SpanCols = 2
            RndrCell(tbl, 0, 18, "Total", 8, True, "Center", "All")
            tbl.Cells(0, 18).SpanCols = 2
            Exit Sub
        End If

        Dim tDesc As String = " "
        If Not IsDBNull(rdr("Date")) Then
            tDesc = FormatDateTime(rdr("Date"), DateFormat.ShortDate)
        End If
        RndrCell(tbl, tRow, 0, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 0).SpanCols = 2

        tDesc = " "
        Dim Qty As Double = 0
        If Not IsDBNull(rdr("Qty")) Then
            ' The cell shows Qty rounded to one decimal, while the full value is kept for the
            ' Total calculation.
            tDesc = FormatNumber(rdr("Qty"), 1)
            Qty = rdr("Qty")
        End If
        RndrCell(tbl, tRow, 2, tDesc, 8, False, "Center", "None")

        tDesc = " "
        If Not IsDBNull(rdr("Reference")) Then
            tDesc = rdr("Reference")
        End If
        RndrCell(tbl, tRow, 3, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 3).SpanCols = 2

        tDesc = " "
        If Not IsDBNull(rdr("Description")) Then
            tDesc = rdr("Description")
        End If
        RndrCell(tbl, tRow, 5, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 5).SpanCols = 3

        tDesc = " "
        If Not IsDBNull(rdr("PartNo")) Then
            tDesc = rdr("PartNo")
        End If
        RndrCell(tbl, tRow, 8, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 8).SpanCols = 2

        tDesc = " "
        ' The Account column is filled from the XAcct field.
        If Not IsDBNull(rdr("XAcct")) Then
            tDesc = rdr("XAcct")
        End If
        RndrCell(tbl, tRow, 10, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 10).SpanCols = 2

        tDesc = " "
        If Not IsDBNull(rdr("ActivityType")) Then
            tDesc = rdr("ActivityType")
        End If
        RndrCell(tbl, tRow, 12, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 12).SpanCols = 2

        tDesc = " "
        If Not IsDBNull(rdr("UserName")) Then
            tDesc = rdr("UserName")
        End If
        RndrCell(tbl, tRow, 14, tDesc, 8, False, "Center", "None")
        tbl.Cells(tRow, 14).SpanCols = 2


        Dim Amt As Double = 0.00
        tDesc = " "
        If Not IsDBNull(rdr("UnitPrice")) Then
            tDesc = FormatNumber(rdr("UnitPrice"), 2)
            Amt = rdr("UnitPrice")
        End If
        RndrCell(tbl, tRow, 16, tDesc, 8, False, "Right", "None")
        tbl.Cells(tRow, 16).SpanCols = 2


        tDesc = " "
        Dim AmtTot As Double = 0.00
        ' A total is printed only when both factors are positive. For example, 3 at 2.50 prints
        ' 7.50, while a zero or negative quantity leaves the cell blank.
        If Qty > 0 And Amt > 0.0 Then
            AmtTot = Qty * Amt
            tDesc = FormatNumber(AmtTot, 2)
        End If
        RndrCell(tbl, tRow, 18, tDesc, 8, False, "Right", "None")
        tbl.Cells(tRow, 18).SpanCols = 2

    End Sub

    ''' <summary>
    ''' Builds the landscape checkout report from the rows of rptSQL. The query must return the
    ''' columns that CheckoutRow reads by name, including XAcct and UnitPrice.
    ''' </summary>
    Public Sub CheckoutReport(ByVal rptSQL As String, Optional ByVal rptTitle As String = "Parts Movement Report")
        Dim sqlConnection1 = New SqlConnection(MainConnect())
        'Open the connection
        Try
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        'Open the Data Reader
        Dim reader As SqlDataReader

        Try
            Dim command As SqlCommand = New SqlCommand(rptSQL, sqlConnection1)
            reader = command.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & rptSQL, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Sub
        End Try

        Dim ra As New RenderArea
        Dim PartCount As Integer = 0
        Dim rt As New RenderTable()
        Dim doc As C1PrintDocument = rptBasicSettings(rptTitle, True)

        If reader.HasRows Then
            Do While reader.Read()
                If PartCount = 0 Then
                    CheckoutRow(reader, doc, rt, 0, True)
                End If
                PartCount += 1
                CheckoutRow(reader, doc, rt, PartCount)
            Loop

            rt.Style.GridLines.All = LineDef.Default

            ' Colors header cells 0 to 19, which matches the 20 columns CheckoutRow lays out.
            For ctr As Int16 = 0 To 19 'column count
                rt.Cells(0, ctr).Style.BackColor = Drawing.Color.Bisque
            Next

            ra.Children.Add(rt)
            doc.Body.Children.Add(ra)

        End If

        reader.Close()
        sqlConnection1.Close()

        Dim ppre As New SSTPreview.sstPreview
        ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")

    End Sub


    ''' <summary>
    ''' Produces the same 18-column table as WizardReport through ShowWizRow. The difference is that
    ''' it opens its own connection and shows a message box when the connection or the query fails.
    ''' It still previews a document with no table when there are no rows.
    ''' </summary>
    Public Sub GroupsReport(ByVal rptSQL As String, Optional ByVal rptTitle As String = "Parts Group Report")

        Dim sqlConnection1 = New SqlConnection(MainConnect())
        'Open the connection
        Try
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

        'Open the Data Reader
        Dim reader As SqlDataReader

        Try
            Dim command As SqlCommand = New SqlCommand(rptSQL, sqlConnection1)
            reader = command.ExecuteReader()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & rptSQL, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sqlConnection1.Close()
            Exit Sub
        End Try

        Dim ra As New RenderArea
        Dim PartCount As Integer = 0
        Dim rt As New RenderTable()
        Dim doc As C1PrintDocument = rptBasicSettings(rptTitle, True)

        If reader.HasRows Then
            Do While reader.Read()
                If PartCount = 0 Then
                    ShowWizRow(reader("UniqueID"), doc, rt, 0, True)
                End If
                PartCount += 1
                ShowWizRow(reader("UniqueID"), doc, rt, PartCount)
            Loop

            rt.Style.GridLines.All = LineDef.Default

            For ctr As Int16 = 0 To 17
                rt.Cells(0, ctr).Style.BackColor = Drawing.Color.Bisque
            Next

            ra.Children.Add(rt)
            doc.Body.Children.Add(ra)

        End If

        reader.Close()
        sqlConnection1.Close()

        Dim ppre As New SSTPreview.sstPreview
        ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")

    End Sub

    'Adds the special field groups of the part from the Special table to the document
    Private Sub PrintSpecialFields(ByVal doc As C1PrintDocument, ByVal strUID As String)

        'Open the Data Reader
        Dim reader As SqlDataReader
        ' Special rows are tied to the part through ParentUID. Each matching row becomes its own
        ' section, in the order the reader returns them.
        Dim strSQL As String = "SELECT * FROM Special WHERE ParentUID = '" & strUID & "'"

        reader = PartsData.MainDataReader(strSQL)
        ' A part with no Special rows adds nothing to the document.
        If Not reader.HasRows Then
            reader.Close()
            Exit Sub
        End If

        Do While reader.Read()
            PrintSpecials(doc, reader)
        Loop

        reader.Close()

    End Sub

    ''' <summary>
    ''' Adds one section for the Special row rdr points at. The banner comes from GroupName, and
    ''' each label/value pair comes from TitleN and FieldN for N from 1 to 8.
    ''' </summary>
    Private Sub PrintSpecials(ByVal doc As C1PrintDocument, ByVal rdr As SqlDataReader)

        'Create the rendering area and table
        Dim ra As New RenderArea()
        Dim rt As New RenderTable()
        Dim rp As RenderParagraph = New RenderParagraph()

        SectionHeader(doc, rdr("GroupName"))

        ' Row 1 is a spacer. The eight fields fill rows 2 to 9, and the closing spacer is written
        ' at row 11, so row 10 is left unwritten.
        rndrInfoRow(rt, 1, " ", " ")

        InfoRow(rt, 2, rdr("Title1"), rdr, "Field1")
        InfoRow(rt, 3, rdr("Title2"), rdr, "Field2")
        InfoRow(rt, 4, rdr("Title3"), rdr, "Field3")
        InfoRow(rt, 5, rdr("Title4"), rdr, "Field4")
        InfoRow(rt, 6, rdr("Title5"), rdr, "Field5")
        InfoRow(rt, 7, rdr("Title6"), rdr, "Field6")
        InfoRow(rt, 8, rdr("Title7"), rdr, "Field7")
        InfoRow(rt, 9, rdr("Title8"), rdr, "Field8")

        rndrInfoRow(rt, 11, " ", " ")

        'Add the paragraph and table to the RenderArea - then add the 
        'RenderArea to the document
        ra.Children.Add(rp)
        ra.Children.Add(rt)
        doc.Body.Children.Add(ra)

    End Sub

    ''' <summary>
    ''' Lays out the same two-cell line as rndrInfoRow, but looks up the value by column name, so
    ''' reading a field that fails does not stop the section.
    ''' </summary>
    Private Sub InfoRow(ByVal ctble As RenderTable, ByVal cRow As Integer, ByVal rTitle As String, ByVal rdr As SqlDataReader, ByVal FieldName As String)
        Dim rValue As String = " "
        ' If reading the field throws, for example because the column does not exist, a message
        ' names the field. The value stays a single space and the row is still written.
        Try
            If Not IsDBNull(rdr(FieldName)) Then
                rValue = rdr(FieldName)
            End If
        Catch ex As Exception
            Dim strError As String = ex.Message & vbCrLf & vbCrLf & FieldName
            MessageBox.Show(strError, "InfoRow Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        ctble.Cells(cRow, 0).Text = rTitle
        ctble.Cells(cRow, 0).SpanCols = 3
        ctble.Cells(cRow, 0).Style.FontSize = 12
        ctble.Cells(cRow, 0).Style.FontBold = False
        ctble.Cells(cRow, 3).Text = rValue
        ctble.Cells(cRow, 3).SpanCols = 8
        ctble.Cells(cRow, 3).Style.FontSize = 12
        ctble.Cells(cRow, 3).Style.FontBold = True
    End Sub

    ''' <summary>
    ''' Returns the first MainSettings row of the database at strConn as a multi-line address block.
    ''' It returns an empty string if the connection cannot be opened.
    ''' </summary>
    Private Function GetCoInfo(ByVal strConn As String) As String
        Dim strCompany As String = ""
        Dim strSQL As String = "SELECT * FROM MainSettings"

        Dim sqlConnection1 As SqlConnection
        Dim cmd As SqlCommand
        Dim reader As SqlDataReader

        Try
            sqlConnection1 = New SqlConnection(strConn)
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & strSQL & vbCrLf & strConn, "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return strCompany
        End Try


        cmd = New SqlCommand(strSQL, sqlConnection1)
        reader = cmd.ExecuteReader()

        ' Only the first row is used, and null fields are left out of the block.
        If reader.HasRows Then
            reader.Read()
            If Not IsDBNull(reader("Company")) Then
                strCompany += reader("Company") + vbCrLf
            End If
            If Not IsDBNull(reader("Address1")) Then
                strCompany += reader("Address1") + vbCrLf
            End If
            ' Address2 is added only when it contains more than whitespace, so a blank value does
            ' not leave an empty line.
            If Not IsDBNull(reader("Address2")) Then
                If Trim(reader("Address2")) <> "" Then
                    strCompany += reader("Address2") + vbCrLf
                End If
            End If
            ' City, Region and Postal share the last line. For example, Springfield, IL and 62701
            ' give "Springfield, IL 62701".
            If Not IsDBNull(reader("City")) Then
                strCompany += reader("City") + ", "
            End If
            If Not IsDBNull(reader("Region")) Then
                strCompany += reader("Region") + " "
            End If
            If Not IsDBNull(reader("Postal")) Then
                strCompany += reader("Postal")
            End If

        End If

        reader.Close()
        sqlConnection1.Close()

        Return strCompany

    End Function

    ''' <summary>
    ''' Prints a one-page transfer slip for one part. It shows both companies' address blocks, the
    ''' part details and the quantity moved, then either previews the slip or exports it to
    ''' ExportFile.
    ''' </summary>
    Public Sub TransferReport(ByVal PartID As Guid, ByVal RemoteConn As String, ByVal TransType As Short, ByVal TransAmt As Integer, ByVal PreviewOnly As Boolean, Optional ByVal ExportFile As String = "")
        Dim sqlInfo As String = "SELECT * FROM Inventory WHERE UniqueID = '" & PartID.ToString & "'"

        Dim sqlConnection1 As SqlConnection
        Dim cmd As SqlCommand
        Dim reader As SqlDataReader

        Try
            sqlConnection1 = New SqlConnection(PartsData.MainConnect())
            sqlConnection1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & sqlInfo & vbCrLf & PartsData.MainConnect(), "Open Data Reader", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try


        cmd = New SqlCommand(sqlInfo, sqlConnection1)
        reader = cmd.ExecuteReader()

        ' If no Inventory row matches PartID, the method closes everything and returns without a
        ' document.
        If Not reader.HasRows Then
            reader.Close()
            sqlConnection1.Close()
            Exit Sub
        End If

        reader.Read()

        Dim ra As New RenderArea
        Dim rt As New RenderTable()
        ' The title includes today's date in short format and the page is portrait.
        Dim doc As C1PrintDocument = rptBasicSettings("Inventory Transfer Report - " & FormatDateTime(Now, DateFormat.ShortDate), False)

        Dim strFrom As String = "Company Tranferred From:"
        Dim strTo As String = "Company Tranferred To:"

        ' TransType 0 puts the From label on the left. Any other value swaps the two labels, while
        ' the address blocks below stay in place.
        If TransType = 0 Then
            RndrCell(rt, 0, 0, strFrom, 12, True, "Left", "None")
            rt.Cells(0, 0).SpanCols = 2
            RndrCell(rt, 0, 2, strTo, 12, True, "Left", "None")
            rt.Cells(0, 2).SpanCols = 2
        Else
            RndrCell(rt, 0, 0, strTo, 12, True, "Left", "None")
            rt.Cells(0, 0).SpanCols = 2
            RndrCell(rt, 0, 2, strFrom, 12, True, "Left", "None")
            rt.Cells(0, 2).SpanCols = 2
        End If

        RndrCell(rt, 1, 0, " ", 10, False, "Left", "None")

        ' The local company is always in the left column and the remote company in the right. With
        ' TransType 1, the left column is therefore labeled as the company transferred to, above
        ' the local address.
        RndrCell(rt, 2, 0, GetCoInfo(PartsData.MainConnect()), 10, False, "Left", "None")
        rt.Cells(2, 0).SpanCols = 2
        RndrCell(rt, 2, 2, GetCoInfo(RemoteConn), 10, False, "Left", "None")
        rt.Cells(2, 2).SpanCols = 2

        RndrCell(rt, 4, 0, " ", 12, True, "Left", "None")
        RndrCell(rt, 5, 0, "INVENTORY ITEM DETAILS:", 12, True, "Left", "None")
        rt.Cells(5, 0).SpanCols = 3

        RndrCell(rt, 6, 0, " ", 10, False, "Left", "None")

        RndrCell(rt, 7, 0, "Description: ", 12, False, "Left", "None")
        ' When a detail field is null, only its label is written and the value cell is left
        ' untouched.
        If Not IsDBNull(reader("Description")) Then
            RndrCell(rt, 7, 1, reader("Description"), 12, True, "Left")
            rt.Cells(7, 1).SpanCols = 2
        End If

        RndrCell(rt, 8, 0, "Manufacturer: ", 12, False, "Left", "None")
        If Not IsDBNull(reader("Manufacturer")) Then
            RndrCell(rt, 8, 1, reader("Manufacturer"), 12, True, "Left", "None")
            rt.Cells(8, 1).SpanCols = 2
        End If

        RndrCell(rt, 9, 0, "Part No: ", 12, False, "Left", "None")
        If Not IsDBNull(reader("PartNo")) Then
            RndrCell(rt, 9, 1, reader("PartNo"), 12, True, "Left")
            rt.Cells(9, 1).SpanCols = 2
        End If

        RndrCell(rt, 10, 0, "Reference: ", 12, False, "Left", "None")
        If Not IsDBNull(reader("Reference")) Then
            RndrCell(rt, 10, 1, reader("Reference"), 12, True, "Left", "None")
            rt.Cells(10, 1).SpanCols = 2
        End If

        RndrCell(rt, 11, 0, "Quantity Transferred ", 12, False, "Left", "None")
        ' The quantity is printed larger, at 16pt bold, so it stands out from the other details.
        RndrCell(rt, 11, 1, TransAmt.ToString, 16, True, "Left", "None")
        rt.Cells(11, 1).SpanCols = 2

        ra.Children.Add(rt)
        doc.Body.Children.Add(ra)

        reader.Close()
        sqlConnection1.Close()

        Dim ppre As New SSTPreview.sstPreview

        ' When PreviewOnly is False, the document goes to the viewer's psExcel action with
        ' ExportFile as the target instead of being previewed.
        If PreviewOnly Then
            ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psPreview, "")
        Else
            ppre.ShowDocument(doc, SSTPreview.sstPreview.pntAction.psExcel, ExportFile)
        End If

        ppre = Nothing

    End Sub

End Module
