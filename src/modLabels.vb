' Builds printable label sheets on a fixed 65-row by 21-column C1 RenderTable grid, placing
' barcode images (and descriptive text on ten-per-sheet labels) into set cell positions, then
' shows the document in an sstPreview window. PrintLabels is the dialog-driven entry point: it
' routes to PrintLikeLabels, which repeats one Inventory record found by PartGuid, or to
' PrintDiffLabels, which lays out the records flagged Selected in Description order. Both load the
' module-level LabelImage before each call to Do10Label or Do30Label, since those methods read it
' rather than taking an image argument. PrintLabel, Label10 and Label30 build sheets without
' loading any image, so they use whatever LabelImage holds at that moment. After a multi-record
' print, ClearALLSelected can reset the Selected flag on the rows just printed.
Imports System.Drawing.Imaging
Imports System.Reflection
Imports C1.C1Preview

Module modLabels
    Dim PicPath As String = AppPath() & "\" & "Default.jpg"
    ''' <summary>
    ''' Shared image that Do10Label and Do30Label put in each label cell; it keeps the last image
    ''' loaded, so later sheets built by Label10 or Label30 reuse it.
    ''' </summary>
    Dim LabelImage As Image = Nothing
    ''' <summary>
    ''' Clears the document, sets page margins and gives the table a fixed grid by writing a space
    ''' into every cell; Do10Label and Do30Label then merge cells of this grid by row and column
    ''' index.
    ''' </summary>
    Private Sub CreateLabelTable(ByVal doc As C1PrintDocument, ByVal rt As RenderTable)
        '   Word documents are created "from scratch".
        '   Just in case, clear the document before adding new content.
        doc.Clear()

        '   Do layout as you would do it in Microsoft Word
        Dim MyMargin As String = ".5in"
        With doc.PageLayout.PageSettings
            .BottomMargin = MyMargin
            .TopMargin = MyMargin
            .LeftMargin = ".125in"
            .RightMargin = ".125in"
        End With

        '   Create a table with 65 rows and 21 columns.
        Dim iRows As Integer = 64
        ' Both values are last indexes, not counts: the inclusive loops below run 0 To 64 and 0 To
        ' 20, giving the 65 x 21 grid the label positions rely on.
        Dim iColumns As Integer = 20

        ' Create the outer table (RenderTable)
        For i As Integer = 0 To iRows
            For j As Integer = 0 To iColumns
                ' A single space is enough to create the cell, so spans set later on any row up to
                ' 64 land on cells that already exist.
                rt.Cells(i, j).Text = " "
            Next j
        Next i

        '   Allow table to grow vertically to fit content.
        rt.RowSizingMode = TableSizingModeEnum.Expand

        '   Allow table to grow horizontally to fit content.
        rt.ColumnSizingMode = TableSizingModeEnum.Expand
    End Sub
    ''' <summary>
    ''' Maps label 1 to 10 onto two columns of five rows: odd labels start in column 1, even ones in
    ''' column 11, and each pair shares a start row. The image fills 3 rows by 5 columns and the
    ''' text fills the 8 rows under it. For example, label 7 gives r = 41, c = 1, so the image
    ''' covers rows 41 to 43 and the text starts at row 44.
    ''' </summary>
    Private Sub Do10Label(ByVal rt As RenderTable, ByVal LabelNo As Short, ByVal LabelText As String)
        Dim c As Integer
        Dim r As Integer = 0
        '   Add table cells.
        Select Case LabelNo - 1
            Case 0, 1
                r = 1
            Case 2, 3
                r = 14
            Case 4, 5
                r = 27
            Case 6, 7
                r = 41
            Case 8, 9
                r = 54
        End Select
        Select Case LabelNo - 1
            Case 0, 2, 4, 6, 8
                c = 1
            Case 1, 3, 5, 7, 9
                c = 11
        End Select

        ' Label 10 gives r = 54, so its text span ends on row 64, the last row CreateLabelTable
        ' creates.
        rt.Cells(r, c).SpanCols = 5
        rt.Cells(r, c).SpanRows = 3
        rt.Cells(r, c).Style.TextAlignVert = AlignVertEnum.Center

        ' Stretching both ways with no aspect ratio makes the image fill the whole 5 x 3 span,
        ' whatever the image's own shape.
        Dim ia As New C1.C1Preview.ImageAlign
        With ia
            .KeepAspectRatio = False
            .StretchHorz = True
            .StretchVert = True
        End With
        rt.Cells(r, c).Style.ImageAlign = ia
        ' If setting the image fails, a message is shown and the method carries on, so the text
        ' below is still placed.
        Try
            rt.Cells(r, c).Image = LabelImage
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Print Label(30)", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        ' The text sits three rows below the image start, directly under the 3-row image span.
        rt.Cells(r + 3, c).SpanCols = 5
        rt.Cells(r + 3, c).SpanRows = 8
        rt.Cells(r + 3, c).Text = LabelText
    End Sub

    ''' <summary>
    ''' Places an image-only label in one of 30 positions: three columns (1, 8 and 15) and ten row
    ''' bands whose start rows step by 7 or 6. No text is written, so each label is just the
    ''' stretched LabelImage over 5 x 5 cells.
    ''' </summary>
    Private Sub Do30Label(ByVal rt As RenderTable, ByVal LabelNo As Short)
        Dim c As Integer
        Dim r As Integer = 0
        '   Add table cells.
        Select Case LabelNo - 1
            Case 0, 1, 2
                r = 0
            Case 3, 4, 5
                r = 7
            Case 6, 7, 8
                r = 14
            Case 9, 10, 11
                r = 20
            Case 12, 13, 14
                r = 27
            Case 15, 16, 17
                r = 34
            Case 18, 19, 20
                r = 40
            Case 21, 22, 23
                r = 47
            Case 24, 25, 26
                r = 54
            Case 27, 28, 29
                r = 60
        End Select
        c = 0
        Select Case LabelNo - 1
            Case 0, 3, 6, 9, 12, 15, 18, 21, 24, 27
                c = 1
            Case 1, 4, 7, 10, 13, 16, 19, 22, 25, 28
                c = 8
            ' Every other value, including numbers outside 1 to 30, falls here, so an out-of-range
            ' label gets column 15 and row 0.
            Case Else
                c = 15
        End Select
        ' Rows 0 to 60 and columns 1, 8 and 15 all sit inside the 65 x 21 grid, and a 5 row span
        ' from row 60 ends on row 64. For example, label 14 gives r = 27 and c = 8.
        rt.Cells(r, c).SpanCols = 5
        rt.Cells(r, c).SpanRows = 5
        rt.Cells(r, c).Style.TextAlignVert = AlignVertEnum.Center

        Dim ia As New C1.C1Preview.ImageAlign
        With ia
            .KeepAspectRatio = False
            .StretchHorz = True
            .StretchVert = True
        End With
        rt.Cells(r, c).Style.ImageAlign = ia
        Try
            rt.Cells(r, c).Image = LabelImage
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Print Label(30)", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Builds one 30-per sheet using the current LabelImage: either only position LabelNo, or all
    ''' 30 positions when PrintAll is set, in which case LabelNo is ignored.
    ''' </summary>
    Public Sub Label30(ByVal LabelNo As Short, Optional ByVal PrintAll As Boolean = False)
        Dim doc As New C1PrintDocument()
        Dim rt As New RenderTable()
        Dim ra As New C1.C1Preview.RenderArea()

        '   Word documents are created "from scratch".
        '   Just in case, clear the document before adding new content.
        doc.Clear()

        '   Get a RenderTable to replicate
        CreateLabelTable(doc, rt)
        If (PrintAll = False) Then
            Do30Label(rt, LabelNo)
        Else
            ' Every position gets the same image, since LabelImage is not changed inside this
            ' loop.
            For i As Short = 1 To 30
                Do30Label(rt, i)
            Next
        End If


        '   Add RenderTable to RenderArea (Word-like document).
        ra.Children.Add(rt)

        '   Render the RenderArea (once per document page).
        doc.Body.Children.Add(ra)

        '   Display document in viewer.
        Dim oPrev As New SSTPreview.sstPreview
        oPrev.ShowDocument(doc, SSTPreview.sstPreview.pntAction.Preview, "")
    End Sub
    ''' <summary>
    ''' Same flow as Label30 for the ten-per layout; with PrintAll, the same LabelText is written on
    ''' all ten labels.
    ''' </summary>
    Public Sub Label10(ByVal LabelNo As Short, Optional ByVal PrintAll As Boolean = False, Optional ByVal LabelText As String = "")
        Dim doc As New C1PrintDocument()
        Dim rt As New RenderTable()
        Dim ra As New C1.C1Preview.RenderArea()

        '   Word documents are created "from scratch".
        '   Just in case, clear the document before adding new content.
        doc.Clear()

        '   Get a RenderTable to replicate
        CreateLabelTable(doc, rt)
        If PrintAll = False Then
            Do10Label(rt, LabelNo, LabelText)
        Else
            For i As Short = 1 To 10
                Do10Label(rt, i, LabelText)
            Next
        End If

        '   Add RenderTable to RenderArea (Word-like document).
        ra.Children.Add(rt)

        '   Render the RenderArea (once per document page).
        doc.Body.Children.Add(ra)

        '   Display document in viewer.
        Dim oPrev As New SSTPreview.sstPreview
        oPrev.ShowDocument(doc, SSTPreview.sstPreview.pntAction.Preview, "")
    End Sub

    ''' <summary>
    ''' Turns a label choice from the caller into a number: the text "Print All" selects every
    ''' position, otherwise Val reads the leading number, so "7" gives 7 and non-numeric text gives
    ''' 0, which places the label at cell 0,0.
    ''' </summary>
    Public Sub PrintLabel(ByVal LabelType As Short, ByVal LabelNo As String, Optional ByVal LabelText As String = "")
        Dim LblNumber As Short
        Dim PrintAll As Boolean = False
        If LabelNo = "Print All" Then
            PrintAll = True
            ' The 1 is only a placeholder, because Label10 and Label30 ignore LabelNo when
            ' PrintAll is True.
            LblNumber = 1
        Else
            LblNumber = Val(LabelNo)
        End If
        ' Type 0 means ten per sheet; any other value gives thirty, and LabelText is only used by
        ' the ten-per layout.
        If LabelType = 0 Then
            Label10(LblNumber, PrintAll, LabelText)
        Else
            Label30(LblNumber, PrintAll)
        End If
    End Sub

    ''' <summary>
    ''' Shows the label options dialog and, only when it returns OK, reads its settings and picks
    ''' the repeated-record or multi-record path. defImage is only passed to the dialog.
    ''' </summary>
    Public Sub PrintLabels(Optional ByVal defImage As Image = Nothing)
        Dim labelClearSelected As Boolean
        Dim labelAllSame As Boolean
        Dim labelFirst As Short
        Dim NoOfLabels As Short = 10
        Dim PrintAll As Boolean

        Dim labForm As New sstBarCodes.clsBarcodes

        If labForm.ShowLabels(defImage) = vbOK Then
            PrintAll = False
            labelClearSelected = labForm.labelClearSelected
            labelAllSame = labForm.labelAllSame
            labelFirst = labForm.labelFirst
            NoOfLabels = 10
            ' Any LabelType other than "30per" keeps the ten-per layout.
            If labForm.LabelType = "30per" Then NoOfLabels = 30
            If labForm.labelAll Then
                PrintAll = True
            Else

            End If
            If labelAllSame Then
                PrintLikeLabels(NoOfLabels, labelFirst, PrintAll)
            Else
                PrintDiffLabels(NoOfLabels, labelFirst, PrintAll, labelClearSelected)
            End If
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Loads the Inventory record for PartGuid, fetches its barcode image into LabelImage and
    ''' builds its text, then fills either the single FirstLabel position or every position from
    ''' FirstLabel to the end of the sheet.
    ''' </summary>
    Private Sub PrintLikeLabels(ByVal LabelCount As Short, ByVal FirstLabel As Short, ByVal PrintAll As Boolean)
        Dim imgSql As String = "SELECT * FROM Inventory WHERE UniqueID = '" & PartGuid.ToString & "'"
        Dim imgRdr As SqlClient.SqlDataReader = MainDataReader(imgSql)
        ' With no matching record, the query text is shown in the message and nothing is printed.
        If Not imgRdr.HasRows Then
            Dim msg As String
            msg = "Inventory record not returned" & vbCrLf & vbCrLf & imgSql
            MessageBox.Show(msg, "Print Label", MessageBoxButtons.OK, MessageBoxIcon.Error)
            imgRdr.Close()
            Exit Sub
        End If
        imgRdr.Read()
        Dim imgStr As String = "SELECT Barcode, UniqueID FROM Inventory WHERE UniqueID = '" & imgRdr("UniqueID").ToString & "'"
        LabelImage = GetDBImage(imgStr, "Inventory", "Barcode", MainConnect)
        ' The text is built before the reader is closed, because strLabelText reads its columns
        ' from the current row.
        Dim lt As String = strLabelText(imgRdr)
        imgRdr.Close()

        Dim doc As New C1PrintDocument()
        Dim rt As New RenderTable()
        Dim ra As New C1.C1Preview.RenderArea()

        '   Word documents are created "from scratch".
        '   Just in case, clear the document before adding new content.
        doc.Clear()

        '   Get a RenderTable to replicate
        CreateLabelTable(doc, rt)

        If PrintAll = False Then
            If LabelCount = 10 Then
                Do10Label(rt, FirstLabel, lt)
            Else
                Do30Label(rt, FirstLabel)
            End If
        Else

            If LabelCount = 10 Then
                ' Starting at FirstLabel leaves the earlier positions blank; for example,
                ' FirstLabel 4 fills labels 4 to 10 with the same image and text.
                For i As Short = FirstLabel To 10
                    Do10Label(rt, i, lt)
                Next
            Else
                For i As Short = FirstLabel To 30
                    Do30Label(rt, i)
                Next
            End If
        End If

        '   Add RenderTable to RenderArea (Word-like document).
        ra.Children.Add(rt)

        '   Render the RenderArea (once per document page).
        doc.Body.Children.Add(ra)

        '   Display document in viewer.
        Dim oPrev As New SSTPreview.sstPreview
        oPrev.ShowDocument(doc, SSTPreview.sstPreview.pntAction.Preview, "")
    End Sub

    ''' <summary>
    ''' Places one selected Inventory record per position, in Description order, starting at
    ''' position FirstLabel and stopping when the reader runs out or the last position is filled.
    ''' </summary>
    Private Sub PrintDiffLabels(ByVal LabelCount As Short, ByVal FirstLabel As Short, ByVal PrintAll As Boolean,
                                ByVal ClearList As Boolean)
        Dim lt As String
        Dim rd As SqlClient.SqlDataReader = MainDataReader("SELECT * FROM Inventory WHERE Selected = 'True' ORDER BY Description")
        Dim imgStr As String = ""
        ' lblNo starts one below FirstLabel because it is incremented before use, so the first
        ' record lands on FirstLabel itself.
        Dim lblNo As Short = FirstLabel - 1
        If Not rd.HasRows Then
            MessageBox.Show("There are no records selected to print. Action could not be completed.", "Print Labels", MessageBoxButtons.OK, MessageBoxIcon.Information)
            rd.Close() : Exit Sub
        End If
        Dim doc As New C1PrintDocument()
        Dim rt As New RenderTable()
        Dim ra As New C1.C1Preview.RenderArea()

        '   Word documents are created "from scratch".
        '   Just in case, clear the document before adding new content.
        doc.Clear()

        '   Get a RenderTable to replicate
        CreateLabelTable(doc, rt)

        If rd.HasRows Then
            ' And evaluates both sides, so rd.Read runs once more when the sheet is already full;
            ' the row it reads is not placed. With FirstLabel 4 and 10 positions, at most 7
            ' records are printed.
            While rd.Read = True And lblNo < LabelCount
                lblNo += 1
                imgStr = "SELECT Barcode, UniqueID FROM Inventory WHERE UniqueID = '" & rd("UniqueID").ToString & "'"
                If Not IsDBNull(rd("Barcode")) Then
                    LabelImage = GetDBImage(imgStr, "Inventory", "Barcode", MainConnect)
                Else
                    ' Resetting to Nothing stops the previous record's barcode from appearing on a
                    ' record with no barcode.
                    LabelImage = Nothing
                End If
                lt = strLabelText(rd)

                If LabelCount = 10 Then
                    Do10Label(rt, lblNo, lt)
                Else
                    Do30Label(rt, lblNo)
                End If

            End While
        End If

        ' The count is the number of positions available from FirstLabel on, for example 10 - 4 +
        ' 1 = 7, and ClearALLSelected clears that many leading rows in the same Description order.
        If ClearList Then ClearALLSelected(LabelCount - FirstLabel + 1)
        rd.Close()
        '   Add RenderTable to RenderArea (Word-like document).
        ra.Children.Add(rt)

        '   Render the RenderArea (once per document page).
        doc.Body.Children.Add(ra)

        '   Display document in viewer.
        Dim oPrev As New SSTPreview.sstPreview
        oPrev.ShowDocument(doc, SSTPreview.sstPreview.pntAction.Preview, "")
    End Sub
    ''' <summary>
    ''' Builds four lines headed Item, Reference, Part No and Company from the reader's current row.
    ''' A null column leaves its heading with nothing after it, and a reader with no rows gives an
    ''' empty string.
    ''' </summary>
    Private Function strLabelText(ByVal rdr As SqlClient.SqlDataReader) As String
        strLabelText = ""
        Dim lt As String
        If rdr.HasRows Then
            lt = "Item: "
            If Not IsDBNull(rdr("Description")) Then lt += rdr("Description")
            lt += vbCrLf & "Reference: "
            If Not IsDBNull(rdr("Reference")) Then lt += rdr("Reference")
            lt += vbCrLf & "Part No: "
            If Not IsDBNull(rdr("PartNo")) Then lt += rdr("PartNo")
            lt += vbCrLf & "Company: "
            If Not IsDBNull(rdr("Manufacturer")) Then lt += rdr("Manufacturer")
            strLabelText = lt
        End If
    End Function

    ''' <summary>
    ''' Loads the single row for UID, sets Selected to False and writes it back through a
    ''' SqlCommandBuilder update. If no row is found, nothing is changed.
    ''' </summary>
    Private Sub ClearSelectedv2(ByVal UID As Guid)
        Dim sSQL As String
        Dim cmdMain As SqlClient.SqlDataAdapter
        Dim dr As DataRow
        Dim dMain As MCMainDataSet
        Dim cBuild As SqlClient.SqlCommandBuilder

        sSQL = "SELECT * FROM Inventory WHERE UniqueID = '" & UID.ToString & "'"

        cmdMain = New SqlClient.SqlDataAdapter(sSQL, PartsData.MainConnect)
        dMain = New MCMainDataSet
        Try
            cmdMain.Fill(dMain, "Inventory")
            If dMain.Tables("Inventory").Rows.Count > 0 Then
                dr = dMain.Tables("Inventory").Rows(0)
                dr.BeginEdit()
                dr("Selected") = False
                dr.EndEdit()
                cBuild = New SqlClient.SqlCommandBuilder(cmdMain)
                cmdMain.UpdateCommand = cBuild.GetUpdateCommand()
                ' With ContinueUpdateOnError set, a failed row update is recorded on the row
                ' instead of raising an exception.
                cmdMain.ContinueUpdateOnError = True
                cmdMain.Update(dMain, "Inventory")
                dMain.AcceptChanges()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Unselect Items", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Like ClearSelectedv2, but it finds the row with Rows.Find by key. If no row matches, dr is
    ''' Nothing and the resulting exception is shown in the message box.
    ''' </summary>
    Private Sub ClearSelectedv1(ByVal UID As Guid)
        Dim sSQL As String
        Dim cmdMain As SqlClient.SqlDataAdapter
        Dim dr As DataRow
        Dim dMain As MCMainDataSet
        Dim cBuild As SqlClient.SqlCommandBuilder

        sSQL = "SELECT * FROM Inventory WHERE UniqueID = '" & UID.ToString & "'"

        cmdMain = New SqlClient.SqlDataAdapter(sSQL, MainConnect())
        dMain = New MCMainDataSet
        Try
            cmdMain.Fill(dMain, "Inventory")
            Dim PID As String = UID.ToString
            dr = dMain.Tables("Inventory").Rows.Find(PID)
            dr.BeginEdit()
            dr("Selected") = False
            dr.EndEdit()
            cBuild = New SqlClient.SqlCommandBuilder(cmdMain)
            cmdMain.ContinueUpdateOnError = True
            cmdMain.UpdateCommand = cBuild.GetUpdateCommand()
            cmdMain.Update(dMain, "Inventory")
            dMain.AcceptChanges()
            dMain.Dispose()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Update Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub
    ''' <summary>
    ''' Fetches only UniqueID and Selected for the row, sets Selected to False, updates it through a
    ''' command builder and then hands the data set to PostMainChanges.
    ''' </summary>
    Private Sub ClearSelected(ByVal UID As Guid)
        Dim sSQL As String
        Dim cmdMain As SqlClient.SqlDataAdapter
        Dim dr As DataRow
        Dim dMain As MCMainDataSet
        Dim cBuild As SqlClient.SqlCommandBuilder

        sSQL = "SELECT UniqueID, Selected FROM Inventory WHERE UniqueID = '" & UID.ToString & "'"

        cmdMain = New SqlClient.SqlDataAdapter(sSQL, MainConnect())
        dMain = New MCMainDataSet
        cmdMain.Fill(dMain, "Inventory")
        dr = dMain.Inventory.Rows(0)
        dr("Selected") = "False"
        dr.EndEdit()
        cBuild = New SqlClient.SqlCommandBuilder(cmdMain)
        cmdMain.UpdateCommand = cBuild.GetUpdateCommand()
        cmdMain.ContinueUpdateOnError = True
        cmdMain.Update(dMain, "Inventory")
        PostMainChanges("Inventory", dMain)
        ' Command() returns the program's command-line arguments; only when they equal "DevTester"
        ' is the row state shown after the update.
        If Command() = "DevTester" Then MsgBox(dr.RowState.ToString)
        Exit Sub

ProcError:
        If Command() = "DevTester" Then
            Dim ErrAction As Integer = MessageBox.Show(Err.Description, "Update Selected Work Order (DEV)", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
            If ErrAction = vbIgnore Then Resume Next
            If ErrAction = vbAbort Then
                End
            Else
                Resume
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' Runs the select on its own connection inside a Using block, so the connection is closed when
    ''' the block ends.
    ''' </summary>
    Private Sub ClearSelected__(ByVal UID As Guid)
        Dim strSQL As String = "SELECT UniqueID, Selected FROM Inventory WHERE UniqueID = '" & UID.ToString & "'"

        Using conn As New SqlClient.SqlConnection(MainConnect())

            Dim da As New SqlClient.SqlDataAdapter
            da.SelectCommand = New SqlClient.SqlCommand(strSQL, conn)

            Dim builder As New SqlClient.SqlCommandBuilder(da)

            Dim ds As New MCMainDataSet
            conn.Open()

            Dim tmpDS As New DataSet("Inventory")
            da.Fill(tmpDS)

            Dim dr As DataRow = ds.Tables("Inventory").Rows(0)
            dr("Selected") = "False"

            da.Update(ds, "Inventory")

        End Using
    End Sub

    ''' <summary>
    ''' Clears the Selected flag on the first NoOfLabels selected rows, using the same query and
    ''' Description order that PrintDiffLabels printed from. The count is capped at the number of
    ''' selected rows, so asking for 7 with 5 selected clears 5.
    ''' </summary>
    Private Sub ClearALLSelected(ByVal NoOfLabels As Integer)
        Dim sSQL As String
        Dim cmd As SqlClient.SqlDataAdapter
        Dim dr As DataRow
        Dim dMain As MCMainDataSet
        Dim cBuild As SqlClient.SqlCommandBuilder
        ' Any error jumps to ProcError, where the handling depends on the command line.
        On Error GoTo ProcError

        sSQL = "SELECT * FROM Inventory WHERE Selected = 'True' ORDER BY Description"

        cmd = New SqlClient.SqlDataAdapter(sSQL, MainConnect())
        dMain = New MCMainDataSet
        cmd.Fill(dMain, "Inventory")
        Dim NoOfRecords As Integer = dMain.Inventory.Rows.Count
        If NoOfRecords < 1 Then Exit Sub
        If NoOfLabels > NoOfRecords Then NoOfLabels = NoOfRecords
        If NoOfRecords < 1 Then Exit Sub
        Dim i As Short = 0
        ' EndEdit commits each row's change so that the single Update call below writes every
        ' changed row back.
        For i = 0 To NoOfLabels - 1
            dr = dMain.Inventory.Rows(i)
            dr("Selected") = "False"
            dr.EndEdit()
        Next

        cBuild = New SqlClient.SqlCommandBuilder(cmd)
        cmd.UpdateCommand = cBuild.GetUpdateCommand()
        cmd.ContinueUpdateOnError = True
        cmd.Update(dMain, "Inventory")
        PostMainChanges("Inventory", dMain)
        Exit Sub

' Under "DevTester", Abort ends the program, Retry repeats the failing statement through Resume,
' and Ignore continues with the next statement; otherwise the method exits without a message.
ProcError:
        Dim ErrAction As Short = 0
        If Command() = "DevTester" Then
            ErrAction = MessageBox.Show(Err.Description, "Update Selected Work Order", MessageBoxButtons.AbortRetryIgnore, MessageBoxIcon.Stop)
            If ErrAction = vbIgnore Then Resume Next
            If ErrAction = vbAbort Then
                End
            Else
                Resume
            End If
        Else
            Exit Sub
        End If
    End Sub

End Module
