' Stands in for Microsoft SQL Server: a TDS front end over PostgreSQL.
' The listener, the settings, and the catalogs (a PostgreSQL database each, created with the schema).
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Npgsql

Module Program
    ' Npgsql connection string without Database. Setting: SQLSTANDIN_PG or the first argument.
    Friend PgBase As String
    ' The T-SQL schema script given to every new catalog. Setting: SQLSTANDIN_SCHEMA or the second argument.
    Friend SchemaPath As String
    ' Lower-case name -> name as the schema script spells it, to give columns their case back.
    Friend SchemaNames As New Dictionary(Of String, String)
    Friend LogStatements As Boolean = Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") <> ""
    Private ReadOnly CatalogLock As New Object

    Function Main(args As String()) As Integer
        PgBase = Setting("SQLSTANDIN_PG", args, 0, "Host=/var/run/postgresql;Username=" & Environment.UserName)
        SchemaPath = Setting("SQLSTANDIN_SCHEMA", args, 1, FindSchema())
        Dim port = CInt(Setting("SQLSTANDIN_PORT", args, 2, "1433"))
        If Not File.Exists(SchemaPath) Then
            Console.Error.WriteLine("Schema script not found: " & SchemaPath)
            Return 1
        End If
        For Each m As Match In Regex.Matches(Regex.Replace(File.ReadAllText(SchemaPath), "--.*", ""), "\w+")
            If Not SchemaNames.ContainsKey(m.Value.ToLowerInvariant()) Then SchemaNames(m.Value.ToLowerInvariant()) = m.Value
        Next

        Dim listeners As New List(Of TcpListener)
        For Each address In {IPAddress.Loopback, IPAddress.IPv6Loopback}
            Try
                Dim l As New TcpListener(address, port)
                l.Start()
                listeners.Add(l)
            Catch ex As SocketException
                Log("Not listening on " & address.ToString() & ": " & ex.Message)
            End Try
        Next
        If listeners.Count = 0 Then Return 1
        Log("SQL Server stand-in on port " & port & " over PostgreSQL (" & PgBase & "), schema " & SchemaPath)
        For Each l In listeners
            Dim t As New Thread(Sub() AcceptLoop(l)) With {.IsBackground = True}
            t.Start()
        Next
        Thread.Sleep(Timeout.Infinite)
        Return 0
    End Function

    Private Sub AcceptLoop(listener As TcpListener)
        Do
            Dim client = listener.AcceptTcpClient()
            client.NoDelay = True
            Dim t As New Thread(Sub() Call New Session(client).Run()) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Function Setting(envName As String, args As String(), index As Integer, fallback As String) As String
        Dim v = Environment.GetEnvironmentVariable(envName)
        If String.IsNullOrEmpty(v) AndAlso args.Length > index Then v = args(index)
        Return If(String.IsNullOrEmpty(v), fallback, v)
    End Function

    ' src/MCMain.sql in the nearest folder above the program that has one.
    Private Function FindSchema() As String
        Dim d = New DirectoryInfo(AppContext.BaseDirectory)
        Do While d IsNot Nothing
            Dim p = Path.Combine(d.FullName, "src", "MCMain.sql")
            If File.Exists(p) Then Return p
            d = d.Parent
        Loop
        Return "src/MCMain.sql"
    End Function

    Sub Log(text As String)
        Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " " & text)
    End Sub

    Friend Function Connect(database As String) As NpgsqlConnection
        Dim b As New NpgsqlConnectionStringBuilder(PgBase) With {.Database = database}
        Dim c As New NpgsqlConnection(b.ConnectionString)
        c.Open()
        Return c
    End Function

    ' Opens the catalog's database, creating it with the schema when no database of that name
    ' (in any case) exists yet. Returns the connection and the name as PostgreSQL has it.
    Friend Function OpenCatalog(ByRef catalog As String) As NpgsqlConnection
        SyncLock CatalogLock
            Using admin = Connect("postgres")
                Dim find As New NpgsqlCommand("SELECT datname FROM pg_database WHERE lower(datname) = lower($1)", admin)
                find.Parameters.Add(New NpgsqlParameter With {.Value = catalog})
                Dim found = find.ExecuteScalar()
                If found IsNot Nothing Then
                    catalog = CStr(found)
                Else
                    Dim quoted = """" & catalog.Replace("""", """""") & """"
                    Call New NpgsqlCommand("CREATE DATABASE " & quoted, admin).ExecuteNonQuery()
                    Try
                        Using db = Connect(catalog)
                            Call New NpgsqlCommand(SchemaToPg(File.ReadAllText(SchemaPath)), db).ExecuteNonQuery()
                        End Using
                        Log("Created database " & quoted & " from " & SchemaPath)
                    Catch
                        NpgsqlConnection.ClearAllPools()
                        Call New NpgsqlCommand("DROP DATABASE IF EXISTS " & quoted, admin).ExecuteNonQuery()
                        Throw
                    End Try
                End If
            End Using
        End SyncLock
        Dim conn = Connect(catalog)
        Call New NpgsqlCommand("SET DateStyle = ISO, MDY", conn).ExecuteNonQuery()
        Return conn
    End Function

    ' The T-SQL script with SQL Server's column types turned into PostgreSQL's, and its names
    ' unbracketed and without dbo, so the tables get plain (lower-case) names.
    Friend Function SchemaToPg(script As String) As String
        script = Regex.Replace(script, "^\s*GO\s*$", "", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
        script = Regex.Replace(script, "(?m)^(\s*(?:\[[^\]]+\]|\w+)\s+)(\w+(?:\s*\(\s*(?:max|\d+(?:\s*,\s*\d+)?)\s*\))?)",
                               Function(m) m.Groups(1).Value & PgType(m.Groups(2).Value))
        Return Sql.Translate(script, New List(Of String), New Dictionary(Of String, String))
    End Function

    Private Function PgType(t As String) As String
        Dim n = Regex.Match(t, "\(\s*(\d+)\s*\)").Groups(1).Value
        Dim name = Regex.Match(t, "^\w+").Value.ToLowerInvariant()
        Dim isMax = t.ToLowerInvariant().Contains("max")
        Select Case name
            Case "uniqueidentifier" : Return "uuid"
            Case "nvarchar", "varchar" : Return If(isMax OrElse n = "", "text", "varchar(" & n & ")")
            Case "nchar", "char" : Return "char(" & If(n = "", "1", n) & ")"
            Case "ntext", "text" : Return "text"
            Case "bit" : Return "boolean"
            Case "int" : Return "integer"
            Case "tinyint" : Return "smallint"
            Case "float" : Return "double precision"
            Case "money", "smallmoney" : Return "numeric(19,4)"
            Case "datetime", "smalldatetime", "datetime2" : Return "timestamp"
            Case "image", "varbinary", "binary" : Return "bytea"
            Case Else : Return t
        End Select
    End Function
End Module
