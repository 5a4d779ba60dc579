' Stands in for DevExpress's WinForms controls: the editors of DevExpress.XtraEditors, their Properties
' objects and editor buttons. No real DevExpress code; written from how frmTransfer calls them, with only
' what it uses. Each editor is the nearest System.Windows.Forms control.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.Windows.Forms

Namespace DevExpress.XtraEditors.Controls
    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
    End Enum

    ' Only held: the stand-ins draw no editor buttons of their own.
    Public Class EditorButton
        Private ReadOnly kind As ButtonPredefines

        Public Sub New(kind As ButtonPredefines)
            Me.kind = kind
        End Sub
    End Class

    ' A ComboBoxEdit's entries; each added entry is passed on to the drop-down list.
    Public Class ComboBoxItemCollection
        Inherits Collection(Of Object)

        Private ReadOnly owner As ComboBoxEdit

        Friend Sub New(owner As ComboBoxEdit)
            Me.owner = owner
        End Sub

        Public Sub AddRange(items As Object())
            For Each item As Object In items
                Add(item)
            Next
        End Sub

        ''' <summary>
        ''' Only insertion is passed on: removing or clearing entries leaves the drop-down list
        ''' unchanged, unlike DevExpress, where this collection is the list itself.
        ''' </summary>
        Protected Overrides Sub InsertItem(index As Integer, item As Object)
            MyBase.InsertItem(index, item)
            owner.Items.Insert(index, item)
            owner.SyncSelection()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ' An editor's Properties: the settings it passes on to the control that owns it.
    Public Class RepositoryItemTextEdit
        Implements ISupportInitialize

        Friend Owner As Control
        Private mReadOnly As Boolean

        Public Property [ReadOnly] As Boolean
            Get
                Return mReadOnly
            End Get
            Set(value As Boolean)
                mReadOnly = value
                ' On a ComboBoxEdit, which is no TextBoxBase, ReadOnly is only stored and the
                ' selection can still change, unlike a read-only DevExpress editor, which takes no
                ' input.
                If TypeOf Owner Is TextBoxBase Then DirectCast(Owner, TextBoxBase).ReadOnly = value
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit

        Public ReadOnly Property Buttons As New List(Of Controls.EditorButton)
        Public Property TextEditStyle As Controls.TextEditStyles = Controls.TextEditStyles.Standard
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemButtonEdit

        Friend Sub New(owner As ComboBoxEdit)
            Me.Owner = owner
            Items = New Controls.ComboBoxItemCollection(owner)
        End Sub

        Public ReadOnly Property Items As Controls.ComboBoxItemCollection
    End Class
End Namespace

Namespace DevExpress.XtraEditors
    Public Class GroupControl
        Inherits GroupBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class SimpleButton
        Inherits Button
    End Class

    Public Class LabelControl
        Inherits Label

        Public Sub New()
            AutoSize = True
        End Sub
    End Class

    ' A text box whose EditValue is its Text.
    Public Class TextEdit
        Inherits TextBox

        Private ReadOnly mProperties As Repository.RepositoryItemTextEdit

        Public Sub New()
            MyClass.New(New Repository.RepositoryItemTextEdit)
        End Sub

        Protected Sub New(properties As Repository.RepositoryItemTextEdit)
            mProperties = properties
            properties.Owner = Me
        End Sub

        Public ReadOnly Property Properties As Repository.RepositoryItemTextEdit
            Get
                Return mProperties
            End Get
        End Property

        ''' <summary>
        ''' Reads back as the Text string: setting 5 gives "5" and Nothing gives an empty string,
        ''' where DevExpress returns the object that was set.
        ''' </summary>
        Public Overridable Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = Convert.ToString(value)
            End Set
        End Property
    End Class

    Public Class MemoEdit
        Inherits TextEdit

        Public Sub New()
            Multiline = True
            AcceptsReturn = True
            ScrollBars = ScrollBars.Vertical
        End Sub

        Public Property UseOptimizedRendering As Boolean
    End Class

    ' Numeric entry: Value and EditValue are the typed number, 0 when the text is empty or not a number.
    Public Class CalcEdit
        Inherits TextEdit

        Public Sub New()
            MyBase.New(New Repository.RepositoryItemButtonEdit)
            TextAlign = HorizontalAlignment.Right
            Text = "0"
        End Sub

        Public Shadows ReadOnly Property Properties As Repository.RepositoryItemButtonEdit
            Get
                Return DirectCast(MyBase.Properties, Repository.RepositoryItemButtonEdit)
            End Get
        End Property

        Public ReadOnly Property Value As Decimal
            Get
                Dim result As Decimal
                Dim typed As String = Text.Trim()

                If Decimal.TryParse(typed, NumberStyles.Float, CultureInfo.CurrentCulture, result) Then Return result
                If Decimal.TryParse(typed, NumberStyles.Float, CultureInfo.InvariantCulture, result) Then Return result
                Return 0D
            End Get
        End Property

        Public Overrides Property EditValue As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                MyBase.EditValue = value
            End Set
        End Property

        ' Lets through digits, signs, separators and editing keys only.
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If Not (Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) OrElse "+-.,".IndexOf(e.KeyChar) >= 0) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    ' A drop-down list whose selection follows EditValue: SelectedIndex is EditValue's place among
    ' Properties.Items, whichever of the two is set first, and choosing an entry sets EditValue.
    Public Class ComboBoxEdit
        Inherits ComboBox

        Private mEditValue As Object
        Private syncing As Boolean

        Public Sub New()
            ' A fixed list whatever TextEditStyle says: nothing can be typed, and an EditValue not
            ' among the items shows as an empty box, where DevExpress lets the user type and shows
            ' such a value as text.
            DropDownStyle = ComboBoxStyle.DropDownList
            Properties = New Repository.RepositoryItemComboBox(Me)
        End Sub

        Public ReadOnly Property Properties As Repository.RepositoryItemComboBox

        Public Property EditValue As Object
            Get
                Return mEditValue
            End Get
            Set(value As Object)
                mEditValue = value
                SyncSelection()
            End Set
        End Property

        Public Shadows Property SelectedIndex As Integer
            Get
                Return Properties.Items.IndexOf(mEditValue)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Properties.Items.Count Then
                    EditValue = Properties.Items(value)
                Else
                    EditValue = Nothing
                End If
            End Set
        End Property

        Friend Sub SyncSelection()
            syncing = True
            Try
                MyBase.SelectedIndex = SelectedIndex
            Finally
                syncing = False
            End Try
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            If Not syncing AndAlso MyBase.SelectedIndex >= 0 Then mEditValue = MyBase.SelectedItem
            MyBase.OnSelectedIndexChanged(e)
        End Sub
    End Class
End Namespace
