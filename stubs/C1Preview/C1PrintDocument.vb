' Stand-in for ComponentOne's C1.C1Preview document model (C1PrintDocument and its render
' objects). It only holds what the program puts in, with just the members src/ uses; nothing is
' measured or drawn here. SSTPreview.sstPreview lays the held content out as text.
Imports System.Drawing

Namespace C1.C1Preview

    Public Enum AlignHorzEnum
        Left
        Right
        Center
        Justify
    End Enum

    Public Enum AlignVertEnum
        Top
        Center
        Bottom
        Justify
    End Enum

    Public Enum TableSizingModeEnum
        Auto
        Fixed
        Expand
    End Enum

    ''' <summary>A line for borders and grid lines: a width such as "1pt" and a colour.</summary>
    Public Class LineDef
        Friend ReadOnly Width As String
        Friend ReadOnly Color As Color

        Public Sub New(ByVal width As String, ByVal color As Color)
            Me.Width = width
            Me.Color = color
        End Sub

        Public Shared ReadOnly Property [Default] As New LineDef("1pt", Color.Black)
    End Class

    ''' <summary>How an image fills its cell.</summary>
    Public Class ImageAlign
        Public Property KeepAspectRatio As Boolean = True
        Public Property StretchHorz As Boolean
        Public Property StretchVert As Boolean
    End Class

    Public Class Spacing
        ' Lengths such as "0.5cm", kept as given.
        Public Property Top As String
        Public Property Bottom As String
    End Class

    Public Class Borders
        Public Property Top As LineDef
        Public Property Bottom As LineDef
        Public Property Left As LineDef
        Public Property Right As LineDef

        ''' <summary>Setting All sets the four sides.</summary>
        Public Property All As LineDef
            Get
                Return Top
            End Get
            Set(ByVal value As LineDef)
                Top = value : Bottom = value : Left = value : Right = value
            End Set
        End Property
    End Class

    Public Class GridLines
        Public Property All As LineDef
    End Class

    ''' <summary>The one style class for render objects, tables and cells.</summary>
    Public Class Style
        Public Property TextAlignHorz As AlignHorzEnum = AlignHorzEnum.Left
        Public Property TextAlignVert As AlignVertEnum = AlignVertEnum.Top
        Public Property FontSize As Single = 10
        Public Property FontBold As Boolean
        Public Property BackColor As Color = Color.Empty
        Public Property ImageAlign As New ImageAlign
        Public ReadOnly Property Spacing As New Spacing
        Public ReadOnly Property Borders As New Borders
        Public ReadOnly Property GridLines As New GridLines
    End Class

    Public MustInherit Class RenderObject
        Public ReadOnly Property Style As New Style
    End Class

    Public Class RenderObjectCollection
        Inherits System.Collections.ObjectModel.Collection(Of RenderObject)
    End Class

    ''' <summary>A container whose children are laid out one after another.</summary>
    Public Class RenderArea
        Inherits RenderObject
        Public ReadOnly Property Children As New RenderObjectCollection
    End Class

    Public Class RenderText
        Inherits RenderObject
        Public Property Text As String

        Public Sub New(ByVal text As String)
            Me.Text = text
        End Sub
    End Class

    ''' <summary>The program only ever adds empty paragraphs; they lay out as nothing.</summary>
    Public Class RenderParagraph
        Inherits RenderObject
    End Class

    Public Class TableCell
        Public Property Text As String = ""
        Public Property Image As Image
        Public Property SpanCols As Integer = 1
        Public Property SpanRows As Integer = 1
        Public ReadOnly Property Style As New Style
    End Class

    ''' <summary>Cells(row, col): a cell is made the first time it is used, and the table grows to
    ''' hold it (reading a cell's Style counts as using it).</summary>
    Public Class TableCellCollection
        Friend ReadOnly Map As New Dictionary(Of Long, TableCell)
        Friend RowCount As Integer
        Friend ColCount As Integer

        Private Shared Function Key(ByVal row As Integer, ByVal col As Integer) As Long
            Return CLng(row) * 100000L + col
        End Function

        Default Public ReadOnly Property Item(ByVal row As Integer, ByVal col As Integer) As TableCell
            Get
                If row < 0 OrElse col < 0 Then Throw New ArgumentOutOfRangeException("row/col")
                Dim cell As TableCell = Nothing
                If Not Map.TryGetValue(Key(row, col), cell) Then
                    cell = New TableCell
                    Map(Key(row, col)) = cell
                End If
                RowCount = Math.Max(RowCount, row + 1)
                ColCount = Math.Max(ColCount, col + 1)
                Return cell
            End Get
        End Property

        ''' <summary>The cell at (row, col) if one was ever used, else Nothing.</summary>
        Friend Function Peek(ByVal row As Integer, ByVal col As Integer) As TableCell
            Dim cell As TableCell = Nothing
            Map.TryGetValue(Key(row, col), cell)
            Return cell
        End Function

        Friend Sub InsertRows(ByVal index As Integer, ByVal count As Integer)
            If count <= 0 Then Exit Sub
            Dim moved As New Dictionary(Of Long, TableCell)
            For Each kv In Map
                Dim r As Integer = CInt(kv.Key \ 100000L)
                Dim c As Integer = CInt(kv.Key Mod 100000L)
                If r >= index Then r += count
                moved(Key(r, c)) = kv.Value
            Next
            Map.Clear()
            For Each kv In moved
                Map(kv.Key) = kv.Value
            Next
            RowCount = Math.Max(RowCount, index) + count
        End Sub
    End Class

    Public Class TableRowCollection
        Private ReadOnly cells As TableCellCollection

        Friend Sub New(ByVal cells As TableCellCollection)
            Me.cells = cells
        End Sub

        ''' <summary>Inserts count empty rows at index, moving the rows from index on down by
        ''' count. A count of 0 does nothing.</summary>
        Public Sub Insert(ByVal index As Integer, ByVal count As Integer)
            cells.InsertRows(index, count)
        End Sub
    End Class

    Public Class TableVectorGroup
        ''' <summary>True: the rows repeat at the top of each page (one page here).</summary>
        Public Property PageHeader As Boolean
    End Class

    Public Class TableVectorGroupCollection
        Private ReadOnly groups As New Dictionary(Of String, TableVectorGroup)

        Default Public ReadOnly Property Item(ByVal first As Integer, ByVal count As Integer) As TableVectorGroup
            Get
                Dim k As String = first & ":" & count
                If Not groups.ContainsKey(k) Then groups(k) = New TableVectorGroup
                Return groups(k)
            End Get
        End Property
    End Class

    Public Class RenderTable
        Inherits RenderObject
        Public ReadOnly Property Cells As New TableCellCollection
        Public ReadOnly Property Rows As TableRowCollection
        Public ReadOnly Property RowGroups As New TableVectorGroupCollection
        Public Property RowSizingMode As TableSizingModeEnum = TableSizingModeEnum.Auto
        Public Property ColumnSizingMode As TableSizingModeEnum = TableSizingModeEnum.Auto

        Public Sub New()
            Rows = New TableRowCollection(Cells)
        End Sub
    End Class

    Public Class PageSettings
        ' Margins are lengths such as ".5in", kept as given.
        Public Property TopMargin As String
        Public Property BottomMargin As String
        Public Property LeftMargin As String
        Public Property RightMargin As String
        Public Property Landscape As Boolean
    End Class

    Public Class PageLayout
        Public ReadOnly Property PageSettings As New PageSettings
        Public Property PageHeader As RenderObject
        Public Property PageFooter As RenderObject
    End Class

    Public Class BodyArea
        Public ReadOnly Property Children As New RenderObjectCollection
    End Class

    Public Class C1PrintDocument
        Public ReadOnly Property PageLayout As New PageLayout
        Public ReadOnly Property Body As New BodyArea

        ''' <summary>Removes the body's content and the page header and footer; the page
        ''' settings stay.</summary>
        Public Sub Clear()
            Body.Children.Clear()
            PageLayout.PageHeader = Nothing
            PageLayout.PageFooter = Nothing
        End Sub
    End Class

End Namespace
