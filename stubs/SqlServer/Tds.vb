' Stands in for Microsoft SQL Server: a TDS front end over PostgreSQL.
' The TDS 7.4 protocol of one client connection: PRELOGIN, LOGIN7, SQL batches, RPC sp_executesql,
' ATTENTION; every statement runs on this session's own PostgreSQL connection.
Imports System.Data
Imports System.Globalization
Imports System.IO
Imports System.Net.Sockets
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql
Imports NpgsqlTypes

Module Tds
    ' SQL_Latin1_General_CP1_CI_AS.
    Public ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Function B(ParamArray bytes As Byte()) As Byte()
        Return bytes
    End Function
End Module

Public Class Session
    Private ReadOnly client As TcpClient
    Private ReadOnly stream As NetworkStream
    Private ReadOnly buf As New MemoryStream
    Private ReadOnly w As BinaryWriter
    Private packetSize As Integer = 4096
    Private packetId As Byte
    Private pg As NpgsqlConnection
    Private catalog As String
    ' SET FMTONLY and SET NO_BROWSETABLE.
    Private fmtOnly, browse As Boolean
    ' Where the ROW being written starts in buf, or -1.
    Private rowStart As Long = -1

    Sub New(c As TcpClient)
        client = c
        stream = c.GetStream()
        w = New BinaryWriter(buf)
    End Sub

    Sub Run()
        Try
            Do
                Dim type, status As Byte
                Dim data = ReadMessage(type, status)
                If data Is Nothing Then Exit Do
                ' RESETCONNECTION (a pooled connection used again): the session options start over.
                If (status And &H18) <> 0 Then fmtOnly = False : browse = False
                Dim ok = True
                Select Case type
                    Case &H12 : PreLogin()
                    Case &H10 : ok = Login(data)
                    Case 1 : Execute(Encoding.Unicode.GetString(data, AllHeaders(data), data.Length - AllHeaders(data)), Nothing)
                    Case 3 : Rpc(data)
                    Case 6
                        If Program.LogStatements Then Log(catalog & " attention")
                        Done(&HFD, &H20, 0, 0)
                    Case Else
                        ErrorToken("TDS message type " & type & " is not supported by the stand-in.")
                        Done(&HFD, 2, 0, 0)
                End Select
                Flush(True)
                If Not ok Then Exit Do
            Loop
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is SocketException
        Catch ex As Exception
            Log("Session ended: " & ex.ToString())
        Finally
            If pg IsNot Nothing Then pg.Dispose()
            client.Close()
        End Try
    End Sub

    ' ---- Packets ----

    ' The payload of the next message (all its packets), or Nothing when the client has gone.
    Private Function ReadMessage(ByRef type As Byte, ByRef status As Byte) As Byte()
        Dim data As New MemoryStream
        Dim header(7) As Byte
        Do
            If Not ReadExact(header, 8) Then Return Nothing
            If data.Length = 0 Then type = header(0) : status = header(1)
            Dim body((CInt(header(2)) << 8 Or header(3)) - 9) As Byte
            If Not ReadExact(body, body.Length) Then Return Nothing
            data.Write(body, 0, body.Length)
            If (header(1) And 1) <> 0 Then Return data.ToArray()
        Loop
    End Function

    Private Function ReadExact(b As Byte(), count As Integer) As Boolean
        Dim got = 0
        Do While got < count
            Dim n = stream.Read(b, got, count - got)
            If n = 0 Then Return False
            got += n
        Loop
        Return True
    End Function

    ' Sends what is buffered as tabular-result packets; with final, the last one ends the message.
    Private Sub Flush(final As Boolean)
        Dim data = buf.ToArray()
        Dim max = packetSize - 8, pos = 0
        Do While data.Length - pos > max OrElse (final AndAlso pos < data.Length)
            Dim n = Math.Min(max, data.Length - pos)
            Dim last = final AndAlso pos + n = data.Length
            packetId = CByte((packetId + 1) And &HFF)
            ' Bytes 4 and 5 of every packet header, the SPID, are always 0 in this stub, whereas
            ' SQL Server puts the session's process id there.
            stream.Write(B(4, If(last, 1, 0), CByte((n + 8) >> 8), CByte((n + 8) And &HFF), 0, 0, packetId, 0), 0, 8)
            stream.Write(data, pos, n)
            pos += n
        Loop
        buf.SetLength(0)
        buf.Write(data, pos, data.Length - pos)
    End Sub

    Private Shared Function AllHeaders(data As Byte()) As Integer
        Return If(data.Length >= 4, BitConverter.ToInt32(data, 0), 0)
    End Function

    ' ---- Tokens ----

    Private Sub USVarChar(s As String)
        w.Write(CUShort(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Private Sub BVarChar(s As String)
        w.Write(CByte(s.Length)) : w.Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ' A token's USHORT length, written once its content is.
    Private Function Mark() As Long
        Mark = buf.Position
        w.Write(0US)
    End Function

    Private Sub Patch(at As Long)
        Dim e = buf.Position
        buf.Position = at
        w.Write(CUShort(e - at - 2))
        buf.Position = e
    End Sub

    Private Sub Done(token As Integer, status As Integer, curCmd As Integer, count As Long)
        w.Write(CByte(token)) : w.Write(CUShort(status)) : w.Write(CUShort(curCmd)) : w.Write(count)
    End Sub

    Private Sub ErrorToken(message As String, Optional number As Integer = 50000, Optional severity As Byte = 16)
        w.Write(CByte(&HAA))
        Dim at = Mark()
        w.Write(number) : w.Write(CByte(1)) : w.Write(severity)
        ' The server name is always localhost and the line number always 1 in this stub, whereas
        ' SQL Server reports its own server name and the line of the batch that failed.
        USVarChar(message) : BVarChar("localhost") : BVarChar("") : w.Write(1)
        Patch(at)
    End Sub

    Private Sub EnvChange(type As Byte, newValue As String, oldValue As String)
        w.Write(CByte(&HE3))
        Dim at = Mark()
        w.Write(type) : BVarChar(newValue) : BVarChar(oldValue)
        Patch(at)
    End Sub

    ' ---- Login ----

    Private Sub PreLogin()
        ' VERSION, ENCRYPTION (not supported), INSTOPT, THREADID, MARS.
        Dim options = {B(15, 0, 7, &HD0, 0, 0), B(2), B(0), B(), B(0)}
        Dim offset = options.Length * 5 + 1
        For i = 0 To options.Length - 1
            w.Write(B(CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(options(i).Length)))
            offset += options(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each o In options
            w.Write(o)
        Next
    End Sub

    ' Any login is accepted; the catalog is opened (created with the schema when new).
    Private Function Login(d As Byte()) As Boolean
        Dim field = Function(o As Integer) Encoding.Unicode.GetString(d, BitConverter.ToUInt16(d, o), BitConverter.ToUInt16(d, o + 2) * 2)
        Dim requested = BitConverter.ToInt32(d, 8)
        catalog = field(68)
        If catalog = "" Then catalog = "master"
        Try
            pg = OpenCatalog(catalog)
        Catch ex As Exception
            Log("Login to " & catalog & " failed: " & ex.Message)
            ErrorToken("Cannot open database """ & catalog & """ requested by the login. " & ex.Message, 4060, 11)
            Done(&HFD, 2, 0, 0)
            Return False
        End Try
        EnvChange(1, catalog, "master")
        ' The collation sent at login is always the fixed one above, whatever the catalog, whereas
        ' SQL Server sends the database's own collation.
        w.Write(B(&HE3, 8, 0, 7, 5)) : w.Write(Collation) : w.Write(CByte(0))
        w.Write(CByte(&HAD))
        Dim at = Mark()
        w.Write(B(1, &H74, 0, 0, 4)) : BVarChar("Microsoft SQL Server") : w.Write(B(15, 0, 7, &HD0))
        Patch(at)
        packetSize = If(requested >= 512 AndAlso requested <= 32767, requested, 4096)
        EnvChange(4, packetSize.ToString(), "4096")
        Done(&HFD, 0, 0, 0)
        Return True
    End Function

    ' ---- Requests ----

    ' An RPC request: only sp_executesql (@stmt, @params, then the parameter values).
    Private Sub Rpc(data As Byte())
        Dim r As New BinaryReader(New MemoryStream(data))
        r.BaseStream.Position = AllHeaders(data)
        Dim nameLength = r.ReadUInt16()
        Dim proc As String
        If nameLength = &HFFFF Then
            Dim id = r.ReadUInt16()
            proc = If(id = 10, "sp_executesql", "procedure id " & id)
        Else
            proc = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2))
        End If
        r.ReadUInt16()
        Dim names As New List(Of String), values As New List(Of Object)
        Do While r.BaseStream.Position < data.Length
            names.Add(Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2)).TrimStart("@"c).ToLowerInvariant())
            r.ReadByte()
            values.Add(ReadValue(r))
        Loop
        If Not proc.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            ErrorToken("Could not find stored procedure '" & proc & "'.", 2812)
            Done(&HFE, 2, 0, 0)
            Return
        End If
        Dim params As New Dictionary(Of String, Object)
        For i = 2 To values.Count - 1
            params(names(i)) = values(i)
        Next
        Execute(CStr(values(0)), params)
    End Sub

    ' Runs a batch (params Nothing) or the statement of an sp_executesql, statement by statement,
    ' stopping at the first error.
    Private Sub Execute(text As String, params As Dictionary(Of String, Object))
        Dim rpc = params IsNot Nothing
        If Program.LogStatements Then Log(catalog & If(rpc, " rpc: ", " batch: ") & text & If(rpc, " (" & String.Join(", ", params.Select(Function(p) p.Key & "=" & If(p.Value, "NULL").ToString())) & ")", ""))
        Dim statements = Sql.Split(text)
        Dim ok = True
        For i = 0 To statements.Count - 1
            ok = Statement(statements(i), params, If(rpc, &HFF, &HFD), If(rpc OrElse i < statements.Count - 1, 1, 0))
            ' The rest of the batch is skipped after any failing statement, whereas SQL Server
            ' goes on with the next statement after many statement-level errors.
            If Not ok Then Exit For
        Next
        If rpc Then
            w.Write(CByte(&H79)) : w.Write(If(ok, 0, 1))
            Done(&HFE, If(ok, 0, 2), 0, 0)
        ElseIf Not ok OrElse statements.Count = 0 Then
            Done(&HFD, If(ok, 0, 2), 0, 0)
        End If
    End Sub

    ' One statement: its results and its DONE token (DONE_MORE in more), or an ERROR and False.
    Private Function Statement(stmt As String, params As Dictionary(Of String, Object), doneToken As Integer, more As Integer) As Boolean
        Dim setting = Regex.Match(stmt, "^\s*SET\s+(\w+)\s*(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If setting.Success AndAlso Not setting.Groups(1).Value.StartsWith("@") Then
            Dim turnOn = setting.Groups(2).Value.Trim().Equals("ON", StringComparison.OrdinalIgnoreCase)
            ' Only FMTONLY and NO_BROWSETABLE change anything here. Any other SET, such as NOCOUNT
            ' or XACT_ABORT, gets a plain DONE and is otherwise ignored, whereas SQL Server
            ' applies it. With NOCOUNT ON, for example, SQL Server leaves the row counts out of
            ' its DONE tokens.
            Select Case setting.Groups(1).Value.ToUpperInvariant()
                Case "FMTONLY" : fmtOnly = turnOn
                Case "NO_BROWSETABLE" : browse = turnOn
            End Select
            Done(doneToken, more, 0, 0)
            Return True
        End If
        Dim order As New List(Of String), names As New Dictionary(Of String, String)
        Dim pgSql = Sql.Translate(stmt, order, names)
        Dim verb = Regex.Match(pgSql, "^\s*(\w+)").Groups(1).Value.ToUpperInvariant()
        If fmtOnly AndAlso verb <> "SELECT" AndAlso verb <> "WITH" Then
            Done(doneToken, more, 0, 0)
            Return True
        End If
        Try
            Using cmd As New NpgsqlCommand(pgSql, pg)
                For Each name In order
                    Dim value As Object = Nothing
                    If params Is Nothing OrElse Not params.TryGetValue(name, value) Then
                        Throw New ArgumentException("Must declare the scalar variable ""@" & name & """.")
                    End If
                    cmd.Parameters.Add(New NpgsqlParameter With {.NpgsqlDbType = NpgsqlDbType.Unknown, .Value = If(value, DBNull.Value)})
                Next
                Dim behavior = If(fmtOnly, CommandBehavior.SchemaOnly, CommandBehavior.Default) Or If(browse, CommandBehavior.KeyInfo, CommandBehavior.Default)
                Using rd = cmd.ExecuteReader(behavior)
                    If rd.FieldCount = 0 Then
                        Dim n = rd.RecordsAffected
                        Dim curCmd = Array.IndexOf({"SELECT", "", "INSERT", "DELETE", "UPDATE"}, verb)
                        Done(doneToken, more Or If(n >= 0, &H10, 0), If(curCmd < 0, 0, &HC1 + curCmd), Math.Max(n, 0))
                        Return True
                    End If
                    Dim cols = Sql.Describe(rd, names, browse)
                    ColMetadata(cols)
                    If browse Then TabNameColInfo(cols)
                    Dim count = 0L
                    Do While rd.Read()
                        rowStart = buf.Position
                        w.Write(CByte(&HD1))
                        For i = 0 To cols.Count - 1
                            Sql.WriteValue(w, cols(i), rd, i)
                        Next
                        rowStart = -1
                        count += 1
                        If buf.Length > packetSize * 4 Then Flush(False)
                    Loop
                    Done(doneToken, more Or If(fmtOnly, 0, &H10), &HC1, count)
                End Using
            End Using
            Return True
        Catch ex As Exception When Not TypeOf ex Is IOException
            Dim pgError = TryCast(ex, PostgresException)
            If Program.LogStatements Then Log("error: " & ex.Message)
            ' A row cut short by the error is taken back.
            If rowStart >= 0 Then buf.SetLength(rowStart) : rowStart = -1
            ' Every statement error goes out as number 50000 with severity 16, carrying the
            ' PostgreSQL message text. SQL Server instead sends each error's own number and
            ' severity, such as 2627 for a duplicate key.
            ErrorToken(If(pgError IsNot Nothing, pgError.MessageText, ex.Message))
            ' A statement that failed inside an explicit transaction leaves it aborted.
            Try
                ' Any failure also ends an open transaction in this stub, whereas under SQL
                ' Server's default XACT_ABORT OFF many statement errors leave the transaction open
                ' for the client to commit or roll back.
                Call New NpgsqlCommand("ROLLBACK", pg).ExecuteNonQuery()
            Catch
            End Try
            Return False
        End Try
    End Function

    Private Sub ColMetadata(cols As List(Of Sql.Column))
        w.Write(CByte(&H81)) : w.Write(CUShort(cols.Count))
        For Each c In cols
            w.Write(0UI)
            w.Write(CUShort(If(c.Nullable, 1, 0) Or &H8))
            Sql.WriteTypeInfo(w, c)
            BVarChar(c.Name)
        Next
    End Sub

    ' Browse mode: the base tables, then each column's table, key flag and base name.
    Private Sub TabNameColInfo(cols As List(Of Sql.Column))
        Dim tables As New List(Of String)
        For Each c In cols
            If c.BaseTable IsNot Nothing AndAlso Not tables.Contains(c.BaseTable) Then tables.Add(c.BaseTable)
        Next
        w.Write(CByte(&HA4))
        Dim at = Mark()
        For Each t In tables
            w.Write(CByte(1)) : USVarChar(t)
        Next
        Patch(at)
        w.Write(CByte(&HA5))
        at = Mark()
        For i = 0 To cols.Count - 1
            Dim c = cols(i)
            Dim status = If(c.BaseTable Is Nothing, 4, 0) Or If(c.IsKey, 8, 0) Or If(c.BaseColumn IsNot Nothing AndAlso c.BaseColumn <> c.Name, &H20, 0)
            w.Write(B(CByte(i + 1), CByte(tables.IndexOf(c.BaseTable) + 1), CByte(status)))
            If (status And &H20) <> 0 Then BVarChar(c.BaseColumn)
        Next
        Patch(at)
    End Sub

    ' ---- Parameter values: each one's invariant text (Nothing for NULL), so PostgreSQL infers
    ' its type from its place; binary values as bytea's hex text. ----

    Private Shared Function ReadValue(r As BinaryReader) As Object
        Dim type = r.ReadByte()
        Dim fixedSize = Array.IndexOf({&H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A}, CInt(type))
        Select Case type
            Case &H24, &H26, &H68, &H6D, &H6F, &H6E ' guid, intn, bitn, fltn, datetimn, moneyn
                r.ReadByte()
                Dim length = r.ReadByte()
                Return If(length = 0, Nothing, FixedText(type, r.ReadBytes(length)))
            Case &H30, &H32, &H34, &H38, &H7F, &H3B, &H3E, &H3D, &H3A, &H3C, &H7A ' the same, not nullable
                Return FixedText(type, r.ReadBytes({1, 1, 2, 4, 8, 4, 8, 8, 4, 8, 4}(fixedSize)))
            Case &H6A, &H6C ' decimaln, numericn
                r.ReadBytes(2)
                Dim scale = r.ReadByte(), length = r.ReadByte()
                If length = 0 Then Return Nothing
                Dim positive = r.ReadByte() <> 0
                Dim digits = New BigInteger(r.ReadBytes(length - 1).Concat({CByte(0)}).ToArray()).ToString().PadLeft(scale + 1, "0"c)
                Return If(positive, "", "-") & If(scale > 0, digits.Insert(digits.Length - scale, "."), digits)
            Case &HE7, &HEF, &HA7, &HAF, &HA5, &HAD ' nvarchar, nchar, varchar, char, varbinary, binary
                Dim max = r.ReadUInt16()
                If type <> &HA5 AndAlso type <> &HAD Then r.ReadBytes(5)
                If max = &HFFFF Then Return Decoded(type, ReadPlp(r))
                Dim length = r.ReadUInt16()
                Return Decoded(type, If(length = &HFFFF, Nothing, r.ReadBytes(length)))
            Case &H22, &H23, &H63 ' image, text, ntext
                r.ReadInt32()
                If type <> &H22 Then r.ReadBytes(5)
                Dim length = r.ReadInt32()
                Return Decoded(type, If(length = -1, Nothing, r.ReadBytes(length)))
            Case &H28, &H29, &H2A ' date, time, datetime2
                Dim scale = If(type = &H28, 0, r.ReadByte())
                Dim length = r.ReadByte()
                If length = 0 Then Return Nothing
                Dim b = r.ReadBytes(length)
                Dim timeLength = If(type = &H28, 0, If(type = &H29, length, length - 3))
                Dim ticks = 0L, days = 0L
                For i = timeLength - 1 To 0 Step -1
                    ticks = ticks * 256 + b(i)
                Next
                ticks *= CLng(10 ^ (7 - scale))
                If type = &H29 Then Return New TimeSpan(ticks).ToString("c")
                Dim format = If(type = &H28, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss.fffffff")
                For i = length - 1 To timeLength Step -1
                    days = days * 256 + b(i)
                Next
                Return New DateTime(days * TimeSpan.TicksPerDay + ticks).ToString(format, CultureInfo.InvariantCulture)
            Case Else
                ' Parameter types outside the cases above, such as datetimeoffset, xml or
                ' table-valued parameters, fail here, whereas SQL Server accepts them.
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2") & " is not supported by the stand-in.")
        End Select
    End Function

    Private Shared Function FixedText(type As Byte, b As Byte()) As String
        Dim inv = CultureInfo.InvariantCulture
        Select Case type
            Case &H24 : Return New Guid(b).ToString()
            Case &H68, &H32 : Return If(b(0) <> 0, "1", "0")
            Case &H6D, &H3B, &H3E
                Return If(b.Length = 4, BitConverter.ToSingle(b, 0).ToString("R", inv), BitConverter.ToDouble(b, 0).ToString("R", inv))
            Case &H6F, &H3D, &H3A
                Dim t As Date
                If b.Length = 4 Then
                    t = #1/1/1900#.AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Else
                    t = #1/1/1900#.AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0))
                End If
                Return t.ToString("yyyy-MM-dd HH:mm:ss.fff", inv)
            Case &H6E, &H3C, &H7A
                Dim money = If(b.Length = 4, BitConverter.ToInt32(b, 0), (CLng(BitConverter.ToInt32(b, 0)) << 32) Or BitConverter.ToUInt32(b, 4))
                Return (money / 10000D).ToString(inv)
            Case Else ' integers
                Select Case b.Length
                    Case 1 : Return b(0).ToString(inv)
                    Case 2 : Return BitConverter.ToInt16(b, 0).ToString(inv)
                    Case 4 : Return BitConverter.ToInt32(b, 0).ToString(inv)
                    Case Else : Return BitConverter.ToInt64(b, 0).ToString(inv)
                End Select
        End Select
    End Function

    Private Shared Function Decoded(type As Byte, b As Byte()) As String
        If b Is Nothing Then Return Nothing
        Select Case type
            Case &HE7, &HEF, &H63 : Return Encoding.Unicode.GetString(b)
            Case &HA7, &HAF, &H23 : Return Encoding.Latin1.GetString(b)
            Case Else : Return "\x" & Convert.ToHexString(b)
        End Select
    End Function

    Private Shared Function ReadPlp(r As BinaryReader) As Byte()
        If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream
        Do
            Dim chunk = r.ReadInt32()
            If chunk = 0 Then Return data.ToArray()
            data.Write(r.ReadBytes(chunk), 0, chunk)
        Loop
    End Function
End Class
