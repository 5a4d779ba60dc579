Imports System.Data.SqlClient
Imports System.IO
Imports System.Reflection

''' <summary>
''' The database side of the tests: each test works in new catalogs of its own on the SQL Server
''' stand-in, and its rows are made through SQL with parameters.
''' </summary>
Friend Module Db
    Friend Function NewCatalog() As String
        Return "Data Source=localhost;Initial Catalog=t_" & Guid.NewGuid().ToString("N").Substring(0, 12) & ";User ID=mc;Password=mc"
    End Function

    ''' <summary>Points the program's main connection at a new catalog and returns it.</summary>
    Friend Function NewLocal() As String
        Dim conn As String = NewCatalog()
        LanbeRex.My.MySettings.Default("MCMainConnectionString") = conn
        Return conn
    End Function

    ''' <summary>Runs the statement with values as @p0, @p1, ... and returns its first value.</summary>
    Friend Function Sql(ByVal conn As String, ByVal statement As String, ByVal ParamArray values() As Object) As Object
        Using c As New SqlConnection(conn)
            Dim cmd As New SqlCommand(statement, c)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
            Next
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>Adds a row of the given columns and values (name, value, name, value ...) with a new key.</summary>
    Friend Function Add(ByVal conn As String, ByVal table As String, ByVal ParamArray columns() As Object) As Guid
        Dim id As Guid = Guid.NewGuid()
        Dim names As New List(Of String) From {KeyOf(table)}
        Dim values As New List(Of Object) From {id}
        For i As Integer = 0 To columns.Length - 1 Step 2
            names.Add(CStr(columns(i)))
            values.Add(columns(i + 1))
        Next
        Dim marks = Enumerable.Range(0, names.Count).Select(Function(i) "@p" & i)
        Sql(conn, "INSERT INTO " & table & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", marks) & ")", values.ToArray())
        Return id
    End Function

    Private Function KeyOf(ByVal table As String) As String
        Select Case table
            Case "Inventory", "Parts_Subs" : Return "UniqueID"
            Case "Parts_Move" : Return "MoveID"
            Case "Parts_Assign" : Return "AssignID"
            Case "Parts_Costs" : Return "CostID"
            Case "Parts_Compare" : Return "CompareID"
            Case "Attachments" : Return "AttachID"
            Case Else : Return "SpecialID"
        End Select
    End Function

    Friend Function Count(ByVal conn As String, ByVal table As String, ByVal where As String, ByVal ParamArray values() As Object) As Integer
        Return CInt(Sql(conn, "SELECT COUNT(*) FROM " & table & " WHERE " & where, values))
    End Function

    ''' <summary>Runs the program's start with these arguments and returns what it wrote.</summary>
    Friend Function Start(ByVal ParamArray args() As String) As String
        Dim out As New StringWriter(), before As TextWriter = Console.Out
        Console.SetOut(out)
        Try
            LanbeRex.Program.Main(args)
        Finally
            Console.SetOut(before)
        End Try
        Return out.ToString()
    End Function
End Module

''' <summary>
''' Answers the windows that the program opens modally: a timer on the test's thread finds each new
''' one, keeps its caption and text in Seen, and hands it to the test's answer; one that the answer
''' leaves alone is cancelled.
''' </summary>
Friend Class Modals
    Implements IDisposable

    Friend ReadOnly Seen As New List(Of String)
    Private ReadOnly answer As Func(Of Form, Boolean)
    Private ReadOnly handled As New HashSet(Of Form)
    Private WithEvents clock As New Timer With {.Interval = 40}

    Friend Sub New(Optional ByVal answer As Func(Of Form, Boolean) = Nothing)
        Me.answer = answer
        clock.Start()
    End Sub

    ''' <summary>All that was seen, one window a line.</summary>
    Friend ReadOnly Property Text As String
        Get
            Return String.Join(vbLf, Seen)
        End Get
    End Property

    Private Sub clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles clock.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Visible AndAlso f.Modal AndAlso handled.Add(f) Then
                Seen.Add(f.Text & vbLf & TextOf(f))
                If answer Is Nothing OrElse Not answer(f) Then f.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function TextOf(ByVal c As Control) As String
        Dim message As FieldInfo = c.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If message IsNot Nothing Then Return CStr(message.GetValue(c))
        Return String.Join(vbLf, c.Controls.Cast(Of Control)().Select(Function(child) child.Text & vbLf & TextOf(child)))
    End Function

    ''' <summary>Each line of what was seen, as its non-empty cells joined by "|".</summary>
    Friend ReadOnly Property Rows As List(Of String)
        Get
            Return Text.Split(CChar(vbLf)).Select(Function(line) String.Join("|", line.Split({" | "}, StringSplitOptions.None).Select(Function(c) c.Trim()).Where(Function(c) c <> ""))).ToList()
        End Get
    End Property

    ''' <summary>The cells of the label sheet seen last, row by row (its 65 rows of 21 cells).</summary>
    Friend ReadOnly Property Sheet As String()()
        Get
            Return Seen.Last().Split(CChar(vbLf)).Select(Function(line) line.TrimEnd(CChar(vbCr)).Split({" | "}, StringSplitOptions.None)).Where(Function(cells) cells.Length = 21).ToArray()
        End Get
    End Property

    ''' <summary>The control of that name on the form.</summary>
    Friend Shared Function Find(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Clicks the button with that text, such as a ribbon item's, on the form.</summary>
    Friend Shared Sub Click(ByVal f As Control, ByVal caption As String)
        Buttons(f).First(Function(b) b.Text = caption).PerformClick()
    End Sub

    Private Shared Function Buttons(ByVal c As Control) As IEnumerable(Of Button)
        Return c.Controls.OfType(Of Button)().Concat(c.Controls.Cast(Of Control)().SelectMany(AddressOf Buttons))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        clock.Dispose()
    End Sub
End Class
