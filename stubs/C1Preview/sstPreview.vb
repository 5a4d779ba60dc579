' Stand-in for the maker's SSTPreview previewer: the C1 renderer, the print preview dialog and
' the printer. A document is laid out as plain text; Preview shows it in a modal window, print
' writes it to standard output (the printer stand-in) and the Excel export writes it to a file.
'
' Text layout (the same for preview, print and export, except the cell separator):
' - Lines, in order: the page header; then the body's objects in order, a RenderArea giving its
'   children's lines recursively, a RenderText one line, a RenderParagraph nothing, a RenderTable
'   one line per row; then the page footer with [PageNo] and [PageCount] replaced by 1 (one page).
'   A missing header or footer gives no line. No blank lines are added between objects.
' - A table runs from row 0 to its last row and, on every row, from column 0 to its last column.
'   The last row/column is the furthest one any used cell reaches, spans included. A cell never
'   used, or covered by another cell's SpanCols/SpanRows, is an empty column. Cells are joined by
'   " | " (preview and print) or a tab (export), so a row of N columns always has N - 1
'   separators and line.Split({" | "}, StringSplitOptions.None) gives the N cells.
' - A cell's text: "[image]" when it holds an image, followed by a space and its text when it
'   has text too.
' - Any text (cell, RenderText, header, footer): split at line breaks (CRLF, CR or LF), each line
'   trimmed, empty lines dropped, the rest joined by " / ". So " " is empty and
'   "Item: A" & vbCrLf & "Reference: " becomes "Item: A / Reference:".
' - Lines end with CRLF in the preview box and the export file (UTF-8, no BOM), and with
'   Console.Out.WriteLine on the printer.
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports C1.C1Preview

Namespace SSTPreview

    Public Class sstPreview

        Public Enum pntAction
            Preview
            psPreview
            psPrint
            psQuickPrint
            psExcel
        End Enum

        ''' <summary>Shows, prints or exports the document; True when done. psExcel needs a
        ''' fileName (False without one); the other actions ignore it.</summary>
        Public Function ShowDocument(ByVal doc As C1PrintDocument, ByVal action As pntAction, ByVal fileName As String) As Boolean
            If doc Is Nothing Then Return False
            Select Case action
                Case pntAction.Preview, pntAction.psPreview
                    ShowPreview(Caption(doc), Layout(doc, " | "))
                Case pntAction.psPrint, pntAction.psQuickPrint
                    For Each line As String In Layout(doc, " | ")
                        Console.Out.WriteLine(line)
                    Next
                    Console.Out.Flush()
                Case pntAction.psExcel
                    If String.IsNullOrEmpty(fileName) Then Return False
                    Dim text As New StringBuilder
                    For Each line As String In Layout(doc, vbTab)
                        text.Append(line).Append(vbCrLf)
                    Next
                    File.WriteAllText(fileName, text.ToString(), New UTF8Encoding(False))
                Case Else
                    Return False
            End Select
            Return True
        End Function

        Private Shared Function Caption(ByVal doc As C1PrintDocument) As String
            Dim lines As New List(Of String)
            If doc.PageLayout.PageHeader IsNot Nothing Then AddObject(lines, doc.PageLayout.PageHeader, " | ")
            Dim title As String = String.Join(" / ", lines)
            If title.Trim() = "" Then Return "Preview"
            Return title
        End Function

        Friend Shared Function Layout(ByVal doc As C1PrintDocument, ByVal separator As String) As List(Of String)
            Dim lines As New List(Of String)
            If doc.PageLayout.PageHeader IsNot Nothing Then AddObject(lines, doc.PageLayout.PageHeader, separator)
            For Each child As RenderObject In doc.Body.Children
                AddObject(lines, child, separator)
            Next
            If doc.PageLayout.PageFooter IsNot Nothing Then
                Dim footer As New List(Of String)
                AddObject(footer, doc.PageLayout.PageFooter, separator)
                For Each line As String In footer
                    lines.Add(line.Replace("[PageNo]", "1").Replace("[PageCount]", "1"))
                Next
            End If
            Return lines
        End Function

        Private Shared Sub AddObject(ByVal lines As List(Of String), ByVal obj As RenderObject, ByVal separator As String)
            If TypeOf obj Is RenderArea Then
                For Each child As RenderObject In DirectCast(obj, RenderArea).Children
                    AddObject(lines, child, separator)
                Next
            ElseIf TypeOf obj Is RenderText Then
                lines.Add(CleanText(DirectCast(obj, RenderText).Text))
            ElseIf TypeOf obj Is RenderTable Then
                AddTable(lines, DirectCast(obj, RenderTable), separator)
            End If
            ' RenderParagraph (and anything else) adds no line.
        End Sub

        Private Shared Sub AddTable(ByVal lines As List(Of String), ByVal table As RenderTable, ByVal separator As String)
            Dim cells As TableCellCollection = table.Cells
            Dim rowCount As Integer = cells.RowCount
            Dim colCount As Integer = cells.ColCount
            Dim covered As New HashSet(Of Long)
            For r As Integer = 0 To cells.RowCount - 1
                For c As Integer = 0 To cells.ColCount - 1
                    Dim cell As TableCell = cells.Peek(r, c)
                    If cell Is Nothing OrElse covered.Contains(r * 100000L + c) Then Continue For
                    Dim spanR As Integer = Math.Max(1, cell.SpanRows)
                    Dim spanC As Integer = Math.Max(1, cell.SpanCols)
                    rowCount = Math.Max(rowCount, r + spanR)
                    colCount = Math.Max(colCount, c + spanC)
                    For dr As Integer = 0 To spanR - 1
                        For dc As Integer = 0 To spanC - 1
                            If dr > 0 OrElse dc > 0 Then covered.Add((r + dr) * 100000L + c + dc)
                        Next
                    Next
                Next
            Next

            For r As Integer = 0 To rowCount - 1
                Dim parts(colCount - 1) As String
                For c As Integer = 0 To colCount - 1
                    Dim cell As TableCell = cells.Peek(r, c)
                    parts(c) = ""
                    If cell IsNot Nothing AndAlso Not covered.Contains(r * 100000L + c) Then
                        parts(c) = CleanText(cell.Text)
                        If cell.Image IsNot Nothing Then parts(c) = ("[image] " & parts(c)).Trim()
                    End If
                Next
                lines.Add(String.Join(separator, parts))
            Next
        End Sub

        ''' <summary>Line breaks become " / ", each line trimmed, empty lines dropped.</summary>
        Private Shared Function CleanText(ByVal text As String) As String
            If text Is Nothing Then Return ""
            Dim kept As New List(Of String)
            For Each part As String In text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(CChar(vbLf))
                If part.Trim() <> "" Then kept.Add(part.Trim())
            Next
            Return String.Join(" / ", kept)
        End Function

        Private Shared Sub ShowPreview(ByVal title As String, ByVal lines As List(Of String))
            Using frm As New Form, txt As New TextBox, pnl As New Panel, btn As New Button
                frm.Name = "frmPreview"
                frm.Text = title
                frm.Size = New Size(900, 600)
                frm.StartPosition = FormStartPosition.CenterScreen
                frm.ShowInTaskbar = False

                txt.Name = "txtDocument"
                txt.Multiline = True
                txt.ReadOnly = True
                txt.WordWrap = False
                txt.ScrollBars = ScrollBars.Both
                txt.Font = New Font(FontFamily.GenericMonospace, 9)
                txt.BackColor = SystemColors.Window
                txt.Dock = DockStyle.Fill
                txt.Text = String.Join(vbCrLf, lines)

                btn.Name = "btnClose"
                btn.Text = "Close"
                btn.DialogResult = DialogResult.Cancel
                btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                pnl.Height = 40
                pnl.Dock = DockStyle.Bottom
                btn.SetBounds(pnl.Width - 90, 8, 80, 25)
                pnl.Controls.Add(btn)

                ' The text box is added first so that it fills what the bottom panel leaves.
                frm.Controls.Add(txt)
                frm.Controls.Add(pnl)
                frm.CancelButton = btn
                frm.ActiveControl = btn   ' so the text is not shown all selected
                frm.ShowDialog()
            End Using
        End Sub

    End Class

End Namespace
