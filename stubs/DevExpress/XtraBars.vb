' Stands in for DevExpress's WinForms controls: the ribbon of DevExpress.XtraBars and the tooltips of
' DevExpress.Utils. No real DevExpress code; written from how frmTransfer calls them, with only what it
' uses. The ribbon shows each captioned BarButtonItem as a plain button across the top of the form.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum

    Public Class ToolTipItem
        Public Property Text As String = ""
        Public Property LeftIndent As Integer
    End Class

    Public Class ToolTipTitleItem
        Inherits ToolTipItem
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New List(Of ToolTipItem)

        ' The items' texts, one a line, as a plain tooltip shows them.
        Friend Function PlainText() As String
            Dim lines As New List(Of String)
            For Each item As ToolTipItem In Items
                If item.Text <> "" Then lines.Add(item.Text.Trim())
            Next
            Return String.Join(Environment.NewLine, lines)
        End Function
    End Class
End Namespace

Namespace DevExpress.XtraBars
    Public Class ItemClickEventArgs
        Inherits EventArgs

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As BarItem
    End Class

    Public Class BarItem
        Inherits Component

        Public Property Caption As String = ""
        Public Property CategoryGuid As Guid
        Public Property Id As Integer
        Public Property LargeImageIndex As Integer = -1
        Public Property Name As String = ""
        Public Property SuperTip As Utils.SuperToolTip

        Public Event ItemClick(sender As Object, e As ItemClickEventArgs)

        Friend Sub RaiseItemClick(sender As Object)
            RaiseEvent ItemClick(sender, New ItemClickEventArgs(Me))
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon
    Public Enum RibbonControlStyle
        [Default]
        Office2010
    End Enum

    Public Class RibbonForm
        Inherits Form

        Public Property AllowFormGlass As Utils.DefaultBoolean = Utils.DefaultBoolean.Default
        Public Property Ribbon As RibbonControl
    End Class

    Public Class RibbonPage
        Inherits Component

        Public ReadOnly Property Groups As New List(Of RibbonPageGroup)
        Public Property Name As String = ""
        Public Property Text As String = ""
    End Class

    Public Class RibbonPageGroup
        Inherits Component

        Public ReadOnly Property ItemLinks As New List(Of BarItem)
        Public Property Name As String = ""
        Public Property ShowCaptionButton As Boolean = True
        Public Property Text As String = ""
    End Class

    ' The ribbon: each page's text, then its groups side by side, each group a row of buttons (one for
    ' every BarButtonItem with a Caption) over the group's caption; items held only in Items come last.
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Private Const ButtonWidth As Integer = 100
        Private Const ButtonHeight As Integer = 76
        Private Const ButtonTop As Integer = 24
        Private ReadOnly tips As New ToolTip

        Public Sub New()
            BackColor = SystemColors.ControlLight
            Size = New Size(400, 145)
        End Sub

        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        Public Property Images As ImageList
        Public ReadOnly Property Items As New List(Of BarItem)
        Public Property LargeImages As ImageList
        Public Property MaxItemId As Integer
        Public ReadOnly Property Pages As New List(Of RibbonPage)
        Public Property RibbonStyle As RibbonControlStyle = RibbonControlStyle.Default
        Public Property ShowApplicationButton As Utils.DefaultBoolean = Utils.DefaultBoolean.Default

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ' The designer sets the items' captions and the groups after adding the items, so the
        ' buttons are made once it is done.
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            BuildButtons()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then tips.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Sub BuildButtons()
            Dim shown As New List(Of BarItem)
            Dim x As Integer = 6

            SuspendLayout()
            For Each page As RibbonPage In Pages
                AddCaption(page.Text, x, 4, ButtonWidth * 2, ContentAlignment.MiddleLeft)
                For Each group As RibbonPageGroup In page.Groups
                    x = AddGroup(group.Text, group.ItemLinks, x, shown)
                Next
            Next
            AddGroup("", Items, x, shown)
            ResumeLayout()
        End Sub

        ' Adds a button for each captioned BarButtonItem not yet shown, from x on, with the caption
        ' beneath; returns where the next group starts.
        Private Function AddGroup(caption As String, groupItems As List(Of BarItem), x As Integer, shown As List(Of BarItem)) As Integer
            Dim left As Integer = x

            For Each item As BarItem In groupItems
                If TypeOf item Is BarButtonItem AndAlso item.Caption <> "" AndAlso Not shown.Contains(item) Then
                    shown.Add(item)
                    AddButton(item, x)
                    x += ButtonWidth + 2
                End If
            Next
            If x = left Then Return x
            AddCaption(caption, left, ButtonTop + ButtonHeight + 4, x - left, ContentAlignment.MiddleCenter)
            Return x + 10
        End Function

        Private Sub AddButton(item As BarItem, x As Integer)
            Dim btn As New Button

            btn.Name = item.Name
            btn.Text = item.Caption
            btn.SetBounds(x, ButtonTop, ButtonWidth, ButtonHeight)
            If LargeImages IsNot Nothing AndAlso item.LargeImageIndex >= 0 AndAlso item.LargeImageIndex < LargeImages.Images.Count Then
                btn.Image = LargeImages.Images(item.LargeImageIndex)
                btn.TextImageRelation = TextImageRelation.ImageAboveText
            End If
            If item.SuperTip IsNot Nothing Then tips.SetToolTip(btn, item.SuperTip.PlainText())
            AddHandler btn.Click, Sub(sender As Object, e As EventArgs) item.RaiseItemClick(Me)
            Controls.Add(btn)
        End Sub

        Private Sub AddCaption(text As String, x As Integer, y As Integer, width As Integer, align As ContentAlignment)
            Dim lbl As New Label

            lbl.Text = text
            lbl.TextAlign = align
            lbl.SetBounds(x, y, width, 16)
            Controls.Add(lbl)
        End Sub
    End Class
End Namespace
